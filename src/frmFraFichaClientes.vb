' Client card window with two views. A read-only grid lists every client from a narrow query, and
' further tabs show and edit one client's full row. MostrarDatos loads the selected client into
' regCli and the text boxes, then looks up the names of its payment form, VAT regime and income
' account. GuardarDatos validates the card, then inserts or updates through a command-builder
' adapter and refreshes the list. BorrarDatos prepares a blank card, and EliminarDatos deletes by
' id. Three flags tie these together: mFichaChange for unsaved edits, mFichaNew for a blank card
' awaiting insert, and mAntReg for the id on display. Choosing a row also sets the shared
' SelectItem flag, and the form closes at once when its Tag is "Salir", so it doubles as a picker.
Imports MySql.Data.MySqlClient


Public Class frmFraFichaClientes

    ''' <summary>
    ''' Holds the grid table CoClientes, the single editable row in Clientes, and the short-lived
    ''' lookup tables FP, RIva and CoIngresos that MostrarDatos empties after each load.
    ''' </summary>
    Dim dsBase As DataSet
    ''' <summary>
    ''' Reads only the list columns, including the hidden Cl_Id that MostrarDatos and EliminarDatos
    ''' use to find the current client.
    ''' </summary>
    Dim daFicha As MySqlDataAdapter
    ''' <summary>
    ''' Recreated for each lookup in MostrarDatos and disposed after the lookups are done.
    ''' </summary>
    Dim daDatos As MySqlDataAdapter
    ''' <summary>
    ''' Its SelectCommand text is rewritten before each fetch, while the insert, update and delete
    ''' commands generated at load stay fixed.
    ''' </summary>
    Dim daCli As MySqlDataAdapter
    ''' <summary>
    ''' Cl_Id of the client currently on the card, with -1 meaning none. MostrarDatos skips
    ''' reloading when the selected id equals it, so typed values survive a refresh.
    ''' </summary>
    Dim mAntReg As Long
    ''' <summary>
    ''' Set by any keystroke or click in an edit control and by the pickers. It is cleared only by a
    ''' successful save, a fresh load, or leaving the card.
    ''' </summary>
    Dim mFichaChange As Boolean

    ''' <summary>
    ''' True after BorrarDatos. GuardarDatos then inserts instead of updating, and EliminarDatos
    ''' does nothing.
    ''' </summary>
    Dim mFichaNew As Boolean
    ''' <summary>
    ''' Grid column index that the search panel filters on, set by a right-click on a header or by
    ''' Space.
    ''' </summary>
    Dim mColumFiltro As Integer
    ''' <summary>
    ''' Zero while the list tab is shown. It takes the tab index on the first move to a detail tab,
    ''' so MostrarDatos runs once per visit and not on moves between detail tabs.
    ''' </summary>
    Dim mAntTab As Long
    Dim FechaMandato As String
    ''' <summary>
    ''' Class-level message text shared by GuardarDatos and btnMandatoRef_Click. Load and
    ''' EliminarDatos declare their own local of the same name.
    ''' </summary>
    Dim strMensaje As String
    Dim tipbtnListRegIva As ToolTip
    Dim tipbtnListFP As ToolTip
    Dim tipbtnListCoIng As ToolTip
    Dim tipbtnMandatoRef As ToolTip

    Private Sub frmFraFichaClientes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If mFichaChange Then
            ' A save that fails validation shows its message and keeps the form open.
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Call GuardarDatos()
                ' GuardarDatos clears mFichaChange only when the save goes through, so a flag
                ' still set here means it stopped on validation or an error.
                e.Cancel = mFichaChange
                If e.Cancel Then Exit Sub
            End If
        End If
        ' Reached when there were no edits, the user declined, or the save succeeded.
        Me.Dispose()
    End Sub

    Private Sub frmFraFichaClientes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        pnlFind.Visible = False
        'conectamos con las Tablas
        Dim strSQL As String = "SELECT Cl_Id, Codigo, Cuenta, Poblacion, NIF" & " FROM Clientes"
        ' The grid gets only the columns it shows plus Cl_Id. The full row is fetched one client
        ' at a time through daCli.
        daFicha = New MySqlDataAdapter(strSQL, myConn)

        ' This query serves only to give the command builder and FillSchema the full column set.
        ' MostrarDatos and GuardarDatos swap in the real WHERE clause later.
        strSQL = "SELECT * FROM Clientes WHERE Cl_Id = 0"
        daCli = New MySqlDataAdapter(strSQL, myConn)
        Dim cbCli As MySqlCommandBuilder = New MySqlCommandBuilder(daCli)
        ' The commands are generated now and assigned to the adapter, so later edits to
        ' SelectCommand text do not change them.
        daCli.UpdateCommand = cbCli.GetUpdateCommand()
        daCli.InsertCommand = cbCli.GetInsertCommand()
        daCli.DeleteCommand = cbCli.GetDeleteCommand()

        'rellenamos el array
        dsBase = New DataSet

        ' FillSchema with SchemaType.Source brings across the source key, so later Fill calls into
        ' CoClientes can refresh matching rows instead of appending copies.
        daFicha.FillSchema(dsBase, SchemaType.Source, "CoClientes")
        daFicha.Fill(dsBase, "CoClientes")
        daCli.FillSchema(dsBase, SchemaType.Source, "Clientes")
        daCli.Fill(dsBase, "Clientes")

        ' Binding to DefaultView lets the search panel filter the grid through RowFilter without
        ' querying again.
        dgvList.DataSource = dsBase.Tables("CoClientes").DefaultView
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        ' All columns are hidden first, so only the four listed below show, whatever the query
        ' returns.
        For Each Col As DataGridViewColumn In dgvList.Columns
            Col.Visible = False
        Next
        dgvList.Columns("Codigo").Visible = True
        dgvList.Columns("Cuenta").Visible = True
        dgvList.Columns("Cuenta").Width = 250
        dgvList.Columns("Cuenta").HeaderText = "Nombre"

        dgvList.Columns("Poblacion").Visible = True
        dgvList.Columns("NIF").Visible = True

        ' Selecting row 0 fires RowEnter, which fills the txtFicha caption. MostrarDatos does
        ' nothing yet because the list tab is active.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList.Item("Cuenta", 0)
        End If

        ' Places the search panel as an overlay inside the grid area, with the box and label sized
        ' to the panel.
        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        pnlFind.Width = dgvList.Width - 60
        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25
        txtFind.Left = 10
        lblFind.Left = 15

        ' Every edit box shares txtNombre's handlers: GotFocus selects all, and KeyDown and
        ' KeyPress mark the card changed. txtNombre itself is wired through its Handles clauses.
        AddHandler txtCodigo.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtNIF.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtApellido1.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtApellido2.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtDireccion.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtPoblacion.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtCodPostal.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtProvincia.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtTelefono.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtFax.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtWWW.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtEmail.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtBanco.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtBIC.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtIBAN.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtMandatoRef.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtMandatoFecha.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtObservCliInt.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtObservCliAlb.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler txtObservCliFra.GotFocus, AddressOf txtNombre_GotFocus

        AddHandler txtCodigo.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtNIF.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtApellido1.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtApellido2.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtDireccion.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtPoblacion.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtCodPostal.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtProvincia.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtTelefono.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtFax.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtWWW.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtEmail.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtBanco.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtBIC.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtIBAN.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtMandatoRef.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtMandatoFecha.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtObservCliInt.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtObservCliAlb.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler txtObservCliFra.KeyDown, AddressOf txtNombre_KeyDown

        AddHandler txtCodigo.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtNIF.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtApellido1.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtApellido2.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtDireccion.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtPoblacion.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtCodPostal.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtProvincia.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtTelefono.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtFax.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtWWW.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtEmail.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtBanco.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtBIC.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtIBAN.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtMandatoRef.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtMandatoFecha.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtObservCliInt.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtObservCliAlb.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler txtObservCliFra.KeyPress, AddressOf txtNombre_KeyPress

        ' txtCodigo's limit of 9 matches the exact 9-character length that GuardarDatos requires.
        txtCodigo.MaxLength = 9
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
        txtBanco.MaxLength = 15
        txtBIC.MaxLength = 11
        txtIBAN.MaxLength = 34
        txtMandatoRef.MaxLength = 35
        txtMandatoFecha.MaxLength = 10
        txtObservCliInt.MaxLength = 255
        txtObservCliAlb.MaxLength = 255
        txtObservCliFra.MaxLength = 255

        dgvList.AutoGenerateColumns = False

        ' Starts with no client on the card and no pending edits. SelectItem is cleared so an
        ' earlier choice is not read as a new one.
        mAntReg = -1
        mFichaChange = False
        mFichaNew = False
        SelectItem = False
        txtFicha.ReadOnly = True

        'iniciamos los ToolTip de los botones
        tipbtnListRegIva = New ToolTip
        tipbtnListRegIva.SetToolTip(btnListRegIva, "Listado Regimenes de Iva")

        tipbtnListFP = New ToolTip
        tipbtnListFP.SetToolTip(btnListFP, "Listado Formas de Pago")

        tipbtnListCoIng = New ToolTip
        tipbtnListCoIng.SetToolTip(btnListCoIng, "Listado Cuentas de Ingresos")

        Dim strMensaje As String

        ' The tooltip describes btnMandatoRef_Click: an empty reference is generated, and any
        ' reference is then passed through CaracteresSEPA.
        strMensaje = "Verifica el Campo" & vbCrLf & vbCrLf & "(campo vacio) Crea una Referencia automáticamente"

        tipbtnMandatoRef = New ToolTip
        tipbtnMandatoRef.SetToolTip(btnMandatoRef, strMensaje)

        ' Starting on the list tab with mAntTab at 0 makes the first move to a detail tab load the
        ' selected client.
        TabControl1.SelectedIndex = 0
        mAntTab = 0

        ' The form is shown before focusing the grid, since Focus has no effect on a control that
        ' is not yet visible.
        Me.Show()
        dgvList.Focus()
    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        ' Guardar asks on its own, Salir asks on closing and Eliminar discards the edit. Either
        ' answer clears the flags, so answering No drops the edits.
        If mFichaChange And (e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" And e.ClickedItem.Text <> "Salir") Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Call GuardarDatos()
            End If
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text

            ' Moving CurrentCell fires RowEnter for the caption. MostrarDatos reloads the card
            ' only when a detail tab is active and exits on the list tab.
            Case "Inicio"
                If Not IsNothing(dgvList.CurrentCell) Then
                    Dim intAnt As Integer = dgvList.CurrentCell.RowIndex
                    If intAnt > 0 Then
                        dgvList.CurrentCell = dgvList.Item("Cuenta", 0)
                        MostrarDatos()
                    End If
                End If

            Case "Anterior"
                If Not IsNothing(dgvList.CurrentCell) Then
                    Dim intAnt As Integer = dgvList.CurrentCell.RowIndex
                    If intAnt > 0 Then
                        intAnt -= 1
                        dgvList.CurrentCell = dgvList.Item("Cuenta", intAnt)
                        MostrarDatos()
                    End If
                End If

            ' Stops at the last row. With 5 rows, index 4 stays put and index 3 moves to 4.
            Case "Siguiente"
                If Not IsNothing(dgvList.CurrentCell) Then
                    Dim intAnt As Integer = dgvList.CurrentCell.RowIndex
                    If intAnt < dgvList.RowCount - 1 Then
                        intAnt += 1
                        dgvList.CurrentCell = dgvList.Item("Cuenta", intAnt)
                        MostrarDatos()
                    End If
                End If

            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    Dim intAnt As Integer = dgvList.CurrentCell.RowIndex
                    If intAnt < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList.Item("Cuenta", dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If

            ' Switching tab first may load the current client through SelectedIndexChanged.
            ' BorrarDatos then wipes it and sets mFichaNew, so the save that follows inserts.
            Case "Nuevo"
                TabControl1.SelectedIndex = 1
                Call BorrarDatos()
                txtCodigo.Focus()

            ' Unlike the generic prompt above, answering No here keeps mFichaChange set, so the
            ' edits stay pending.
            Case "Guardar"
                If mFichaChange Then
                    If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Call GuardarDatos()
                    End If
                End If

            Case "Eliminar"
                Call EliminarDatos()

            ' Shows the card, which fills regCli through MostrarDatos, before flagging the choice.
            ' As a picker with Tag "Salir", the form then closes with regCli holding the chosen
            ' client.
            Case "Aceptar"
                TabControl1.SelectedIndex = 1
                SelectItem = True
                If Me.Tag = "Salir" Then Me.Close()

            ' Closing goes through FormClosing, which still offers to save pending edits.
            Case "Salir"
                SelectItem = False
                Me.Close()

        End Select
        dgvList.Focus()

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        ' Only the first move away from the list loads data. Going from tab 1 to tab 2 leaves
        ' mAntTab non-zero and skips MostrarDatos, as does a new card (mFichaNew).
        If TabControl1.SelectedIndex > 0 Then
            If mAntTab = 0 Then
                mAntTab = TabControl1.SelectedIndex
                If mFichaNew = False Then
                    Call MostrarDatos()
                End If
            End If
        Else
            ' Returning to the list ends the visit. Edits are saved or discarded, and mAntReg at
            ' -1 forces a full reload on the next visit, even for the same client.
            If mFichaChange Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Call GuardarDatos()
                End If
            End If
            mFichaChange = False
            mFichaNew = False
            mAntReg = -1
            mAntTab = 0
            dgvList.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Same selection path as Aceptar and Enter: the tab change loads regCli before SelectItem is
    ''' set and the picker closes.
    ''' </summary>
    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        TabControl1.SelectedIndex = 1
        SelectItem = True
        If Me.Tag = "Salir" Then Me.Close()
    End Sub

    Private Sub dgvList_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvList.ColumnHeaderMouseClick
        ' Only the right button opens the search. A left click keeps the grid's default header
        ' behavior.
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
            If Me.Tag = "Salir" Then Me.Close()
        End If
        If e.KeyCode = Keys.Escape Then
            SelectItem = False
            Me.Close()
        End If
        ' Space searches the Cuenta column, whose header reads "Nombre".
        If e.KeyCode = Keys.Space Then
            mColumFiltro = dgvList.Columns("Cuenta").Index
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter

        ' The row comes from e.RowIndex, the row being entered, rather than from CurrentCell.
        txtFicha.Text = ValString(dgvList.Item("Codigo", e.RowIndex).Value, 0, "") & " - " & ValString(dgvList.Item("Cuenta", e.RowIndex).Value, 0, "")

    End Sub

    Private Sub MostrarDatos()

        ' Loads only when a detail tab is visible, so grid navigation on the list tab costs no
        ' queries.
        If TabControl1.SelectedIndex = 0 Then
            Exit Sub
        End If

        If IsNothing(dgvList.CurrentCell) Then Exit Sub

        Dim strSQL As String
        Dim lngID As Long
        Dim drDatos As DataRow

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Clears the edit table first, so Rows(0) below is the client just fetched and not a
            ' leftover row.
            dsBase.Tables("Clientes").Rows.Clear()
            ' The id comes from the hidden Cl_Id column of the grid's current row, not from
            ' regCli.
            lngID = dgvList.Item("Cl_Id", dgvList.CurrentCell.RowIndex).Value

            strSQL = "SELECT * FROM Clientes WHERE Cl_Id = " & lngID.ToString

            daCli.SelectCommand.CommandText = strSQL
            daCli.Fill(dsBase, "Clientes")

            If dsBase.Tables("Clientes").Rows.Count = 0 Then
                Call BorrarDatos()
            Else
                drDatos = dsBase.Tables("Clientes").Rows(0)
                With drDatos
                    ' When the fetched client is already on the card, Exit Sub leaves the boxes,
                    ' mFichaChange and mFichaNew untouched. With mAntReg at -1 this test never
                    ' matches.
                    If mAntReg = .Item("Cl_Id") Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' Some columns are assigned straight from the row, while others go through
                    ' ValString or ValField with an explicit default argument.
                    regCli.Cl_Id = .Item("Cl_Id")
                    regCli.Codigo = .Item("Codigo")
                    regCli.Cuenta = .Item("Cuenta")
                    regCli.Nombre = .Item("Nombre")
                    regCli.Apellido1 = .Item("Apellido1")
                    regCli.Apellido2 = .Item("Apellido2")
                    regCli.Direccion = ValString(.Item("Direccion"), 0, "")
                    regCli.CodPostal = .Item("CodPostal")
                    regCli.Poblacion = .Item("Poblacion")
                    regCli.Provincia = .Item("Provincia")
                    regCli.NIF = .Item("NIF")
                    regCli.Telefono1 = .Item("Telefono1")
                    regCli.Telefono2 = .Item("Telefono2")
                    regCli.WWW = ValString(.Item("WWW"), 0, "")
                    regCli.Email = ValString(.Item("Email"), 0, "")
                    regCli.FP_Id = .Item("FP_Id")
                    regCli.RIva_Id = .Item("RIva_Id")
                    regCli.CoIng_Id = .Item("CoIng_Id")
                    regCli.Banco = .Item("Banco")
                    regCli.BIC = ValString(.Item("BIC"), 0, "")
                    regCli.IBAN = ValString(.Item("IBAN"), 0, "")
                    regCli.MandatoRef = ValString(.Item("MandatoRef"), 0, "")
                    regCli.MandatoFecha = ValField(.Item("MandatoFecha"), "Date", 0, dateEjer)
                    regCli.CliAsJuridica = .Item("CliAsJuridica")
                    regCli.ObservInt = .Item("ObservInt")
                    regCli.ObservAlb = .Item("ObservAlb")
                    regCli.ObservFra = .Item("ObservFra")
                    regCli.ImpAlbValor = ValField(.Item("ImpAlbValor"), "Boolean", 0, TriState.False)

                    ' The boxes are filled from regCli rather than from the row, so regCli and the
                    ' card start out identical.
                    txtCodigo.Text = regCli.Codigo
                    txtNombre.Text = regCli.Nombre
                    txtApellido1.Text = regCli.Apellido1
                    txtApellido2.Text = regCli.Apellido2
                    txtDireccion.Text = regCli.Direccion
                    txtCodPostal.Text = regCli.CodPostal
                    txtPoblacion.Text = regCli.Poblacion
                    txtProvincia.Text = regCli.Provincia
                    txtNIF.Text = regCli.NIF
                    txtTelefono.Text = regCli.Telefono1
                    txtFax.Text = regCli.Telefono2
                    txtWWW.Text = regCli.WWW
                    txtEmail.Text = regCli.Email
                    ' Setting Checked from code fires the CheckedChanged handlers but not Click,
                    ' so loading relabels the card without marking it changed.
                    chkImpAlbValorado.Checked = regCli.ImpAlbValor

                    txtBanco.Text = regCli.Banco
                    txtBIC.Text = regCli.BIC
                    txtIBAN.Text = regCli.IBAN
                    txtMandatoRef.Text = regCli.MandatoRef
                    txtMandatoFecha.Text = regCli.MandatoFecha
                    chkCliAsJuridica.Checked = regCli.CliAsJuridica

                    txtObservCliInt.Text = regCli.ObservInt
                    txtObservCliAlb.Text = regCli.ObservAlb
                    txtObservCliFra.Text = regCli.ObservFra
                End With

                'buscamos la forma de pago del cliente
                strSQL = "SELECT * FROM FP WHERE FP_Id = " & regCli.FP_Id.ToString
                daDatos = New MySqlDataAdapter(strSQL, myConn)
                daDatos.Fill(dsBase, "FP")
                If dsBase.Tables("FP").Rows.Count > 0 Then
                    With dsBase.Tables("FP").Rows(0)
                        regFP.FP_Id = .Item("FP_Id")
                        regFP.Nombre = .Item("Nombre")
                        regFP.Plazos = .Item("Plazos")
                        regFP.PDias = .Item("PDias")
                        regFP.MDias = .Item("MDias")
                        regFP.DM = .Item("DM")
                    End With
                    txtFP.Text = regFP.Nombre
                End If

                'buscamos el Regimen de iva asociado al cliente
                strSQL = "SELECT * FROM RIva WHERE RIva_Id = " & regCli.RIva_Id.ToString
                daDatos = New MySqlDataAdapter(strSQL, myConn)
                daDatos.Fill(dsBase, "RIva")
                If dsBase.Tables("RIva").Rows.Count > 0 Then
                    With dsBase.Tables("RIva").Rows(0)
                        regRIva.RIva_Id = .Item("RIva_Id")
                        regRIva.Nombre = .Item("Nombre")
                    End With
                    txtRegIva.Text = regRIva.Nombre
                End If

                'buscar la cuenta de ingresos asociada al cliente
                strSQL = "SELECT * FROM CoIngresos WHERE CoIng_Id = " & regCli.CoIng_Id.ToString
                daDatos = New MySqlDataAdapter(strSQL, myConn)
                daDatos.Fill(dsBase, "CoIngresos")
                If dsBase.Tables("CoIngresos").Rows.Count > 0 Then
                    With dsBase.Tables("CoIngresos").Rows(0)
                        regCoIng.CoIng_Id = .Item("CoIng_Id")
                        regCoIng.Nombre = .Item("Nombre")
                    End With
                    txtCoIng.Text = regCoIng.Nombre
                End If

                ' mAntReg is updated only after the whole load succeeds, so a failed load is
                ' retried on the next call.
                mAntReg = regCli.Cl_Id
            End If

            ' A freshly loaded or blank card has nothing to save.
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Runs in its own Try because a lookup table may not exist yet if the first block failed
        ' early. The empty Catch lets the cursor still be reset.
        Try
            dsBase.Tables("FP").Clear()
            dsBase.Tables("RIva").Clear()
            dsBase.Tables("CoIngresos").Clear()
            daDatos.Dispose()

        Catch ex As Exception

        End Try

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub GuardarDatos()
        'GUARDAMOS LOS DATOS EN TABLAS
        If mFichaChange = False Then Exit Sub

        Dim strSQL As String
        Dim drDatos As DataRow
        Dim strNewCodigo As String

        ' The code must be exactly 9 characters after trimming. For example, "12345" is refused
        ' and "123456789" passes.
        If txtCodigo.Text.Trim.Length <> 9 Then
            MsgBox("Codigo incorrecto : Debe tener 9 digitos")
            Exit Sub
        End If

        If txtNIF.Text.Trim = "" Then
            MsgBox("Debe introducir el NIF")
            Exit Sub
        End If
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Cliente")
            Exit Sub
        End If
        ' An id of 0 means no choice. A new card takes the defaults from BorrarDatos, and the list
        ' buttons change them.
        If regCli.FP_Id = 0 Then
            MsgBox("Debe seleccionar una forma de Pago")
            Exit Sub
        End If
        If regCli.RIva_Id = 0 Then
            MsgBox("Debe seleccionar un Regimen de Iva")
            Exit Sub
        End If
        If regCli.CoIng_Id = 0 Then
            MsgBox("Debe seleccionar una Cuenta de Ingreso asociada")
            Exit Sub
        End If

        'Chequeamos si la referencia del Mandato solo contiene caracteres válidos
        strNewCodigo = CaracteresSEPA(txtMandatoRef.Text.Trim)
        If strNewCodigo <> txtMandatoRef.Text.Trim Then
            strMensaje = "Se ha producido un error :" & vbCrLf & vbCrLf
            strMensaje = strMensaje & "La Referencia del Mandato Bancario debe contener solo caracteres Alfanumericos" & vbCrLf & vbCrLf

            strMensaje = strMensaje & "(letras o números o /-+?:().,)"
            MsgBox(strMensaje)
            Exit Sub
        End If

        Try
            strNewCodigo = txtCodigo.Text
            ' For a new card regCli.Codigo is "" and the typed code has 9 characters, so this
            ' check always runs. It also leaves the Clientes table empty before the insert below.
            If regCli.Codigo <> strNewCodigo Then
                dsBase.Tables("Clientes").Rows.Clear()
                strSQL = "SELECT * FROM Clientes WHERE Codigo = @Codigo"

                daCli.SelectCommand.CommandText = strSQL
                ' The parameter is removed again after the Fill, because other fetches reuse this
                ' SelectCommand with plain concatenated text.
                daCli.SelectCommand.Parameters.Clear()
                daCli.SelectCommand.Parameters.AddWithValue("@Codigo", strNewCodigo)
                daCli.Fill(dsBase, "Clientes")
                daCli.SelectCommand.Parameters.Clear()

                If dsBase.Tables("Clientes").Rows.Count > 0 Then
                    MsgBox("No se pueden Grabar los datos." & vbCrLf & vbCrLf & "Ya existe un Cliente con ese Codigo.")
                    Exit Sub
                End If
            End If

            Me.Cursor = Cursors.WaitCursor

            regCli.Codigo = txtCodigo.Text
            regCli.Nombre = txtNombre.Text.Trim
            regCli.Apellido1 = txtApellido1.Text.Trim
            regCli.Apellido2 = txtApellido2.Text.Trim
            ' A company's Cuenta is its Nombre alone. A person's Cuenta joins three parts with
            ' spaces, so Nombre "Luis", Apellido1 "Gil" and an empty Apellido2 give "Luis Gil "
            ' with a trailing space.
            If chkCliAsJuridica.Checked Then
                regCli.Cuenta = regCli.Nombre
            Else
                regCli.Cuenta = regCli.Nombre & " " & regCli.Apellido1 & " " & regCli.Apellido2
            End If
            regCli.Direccion = txtDireccion.Text
            regCli.CodPostal = txtCodPostal.Text
            regCli.Poblacion = txtPoblacion.Text
            regCli.Provincia = txtProvincia.Text
            regCli.NIF = txtNIF.Text
            regCli.Telefono1 = txtTelefono.Text
            regCli.Telefono2 = txtFax.Text
            regCli.WWW = txtWWW.Text
            regCli.Email = txtEmail.Text
            regCli.Banco = txtBanco.Text
            regCli.BIC = txtBIC.Text
            regCli.IBAN = txtIBAN.Text
            regCli.MandatoRef = txtMandatoRef.Text
            ' CDate throws on text that is not a date. Control then passes to the Catch below with
            ' the flags still set.
            regCli.MandatoFecha = CDate(txtMandatoFecha.Text)

            regCli.CliAsJuridica = chkCliAsJuridica.Checked

            regCli.ObservInt = txtObservCliInt.Text
            regCli.ObservAlb = txtObservCliAlb.Text
            regCli.ObservFra = txtObservCliFra.Text

            regCli.ImpAlbValor = chkImpAlbValorado.Checked

            If mFichaNew Then
                drDatos = dsBase.Tables("Clientes").NewRow
                With drDatos
                    .Item("Codigo") = regCli.Codigo
                    .Item("Cuenta") = regCli.Cuenta
                    .Item("Nombre") = regCli.Nombre
                    .Item("Apellido1") = regCli.Apellido1
                    .Item("Apellido2") = regCli.Apellido2
                    .Item("Direccion") = regCli.Direccion
                    .Item("CodPostal") = regCli.CodPostal
                    .Item("Poblacion") = regCli.Poblacion
                    .Item("Provincia") = regCli.Provincia
                    .Item("NIF") = regCli.NIF
                    .Item("Telefono1") = regCli.Telefono1
                    .Item("Telefono2") = regCli.Telefono2
                    .Item("WWW") = regCli.WWW
                    .Item("Email") = regCli.Email
                    .Item("Banco") = regCli.Banco
                    .Item("BIC") = regCli.BIC
                    .Item("IBAN") = regCli.IBAN
                    .Item("MandatoRef") = regCli.MandatoRef
                    .Item("MandatoFecha") = regCli.MandatoFecha
                    .Item("CliAsJuridica") = regCli.CliAsJuridica
                    .Item("ObservInt") = regCli.ObservInt
                    .Item("ObservAlb") = regCli.ObservAlb
                    .Item("ObservFra") = regCli.ObservFra
                    .Item("FP_Id") = regCli.FP_Id
                    .Item("RIva_Id") = regCli.RIva_Id
                    .Item("CoIng_Id") = regCli.CoIng_Id
                    .Item("ImpAlbValor") = regCli.ImpAlbValor
                    ' dtCom, NCopAlb and NCopFra have no control on this form, so a new client
                    ' starts with all three at 0.
                    .Item("dtCom") = 0
                    .Item("NCopAlb") = 0
                    .Item("NCopFra") = 0

                End With

                dsBase.Tables("Clientes").Rows.Add(drDatos)
                ' The Clientes table holds only this added row, so Update sends a single insert
                ' through the builder's InsertCommand.
                daCli.Update(dsBase, "Clientes")
                drDatos = Nothing

                ' Refills the list without clearing it first, relying on the schema key to merge
                ' existing rows, so the new client appears alongside them.
                daFicha.Fill(dsBase, "CoClientes")

                ' The new client's row, found by its code wherever the sort puts it, is made current.
                For Each fila As DataGridViewRow In dgvList.Rows
                    If fila.Cells("Codigo").Value = regCli.Codigo Then dgvList.CurrentCell = fila.Cells("Cuenta")
                Next

            Else
                ' Refetching by id gives the builder's update command the row's stored values to
                ' match on, then the edited values overwrite them.
                dsBase.Tables("Clientes").Rows.Clear()
                strSQL = "SELECT * FROM Clientes WHERE Cl_Id = " & regCli.Cl_Id
                daCli.SelectCommand.CommandText = strSQL
                daCli.Fill(dsBase, "Clientes")

                If dsBase.Tables("Clientes").Rows.Count = 0 Then
                    Me.Cursor = Cursors.Default
                    MsgBox("Error : No se han encontrado los datos de este Cliente")
                    Exit Sub
                End If
                drDatos = dsBase.Tables("Clientes").Rows(0)
                With drDatos
                    .Item("Codigo") = regCli.Codigo
                    .Item("Cuenta") = regCli.Cuenta
                    .Item("Nombre") = regCli.Nombre
                    .Item("Apellido1") = regCli.Apellido1
                    .Item("Apellido2") = regCli.Apellido2
                    .Item("Direccion") = regCli.Direccion
                    .Item("CodPostal") = regCli.CodPostal
                    .Item("Poblacion") = regCli.Poblacion
                    .Item("Provincia") = regCli.Provincia
                    .Item("NIF") = regCli.NIF
                    .Item("Telefono1") = regCli.Telefono1
                    .Item("Telefono2") = regCli.Telefono2
                    .Item("WWW") = regCli.WWW
                    .Item("Email") = regCli.Email
                    .Item("Banco") = regCli.Banco
                    .Item("BIC") = regCli.BIC
                    .Item("IBAN") = regCli.IBAN
                    .Item("MandatoRef") = regCli.MandatoRef
                    .Item("MandatoFecha") = regCli.MandatoFecha
                    .Item("CliAsJuridica") = regCli.CliAsJuridica
                    .Item("ObservInt") = regCli.ObservInt
                    .Item("ObservAlb") = regCli.ObservAlb
                    .Item("ObservFra") = regCli.ObservFra
                    .Item("FP_Id") = regCli.FP_Id
                    .Item("RIva_Id") = regCli.RIva_Id
                    .Item("CoIng_Id") = regCli.CoIng_Id
                    .Item("ImpAlbValor") = regCli.ImpAlbValor
                    ' dtCom, NCopAlb and NCopFra have no field here and keep their stored values.
                End With

                ' Update sends the modified row through the builder's UpdateCommand.
                daCli.Update(dsBase, "Clientes")
                drDatos = Nothing
                daFicha.Fill(dsBase, "CoClientes")

            End If

            ' The flags are cleared only after the database accepted the row.
            mFichaChange = False
            mFichaNew = False
        Catch ex As Exception
            ' A row that failed to save is dropped, or the next Update would send it again.
            dsBase.Tables("Clientes").RejectChanges()
            MsgBox(ex.Message)
        End Try

        ' After an insert this loads the new client's row. After an update mAntReg already
        ' matches, so the typed values stay.
        MostrarDatos()

        ' Also resets the cursor set before the save when the Catch path skipped that.
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Prepares a blank card for a new client. The regFPdef, regRIvadef and regCoIngdef records
    ''' supply the initial payment form, regime and account, so those checks in GuardarDatos pass
    ''' unless the defaults are 0.
    ''' </summary>
    Private Sub BorrarDatos()

        txtCodigo.Text = ""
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
        ' New clients start with the ImpAlbValor option on, and regCli matches it below.
        chkImpAlbValorado.Checked = True
        chkCliAsJuridica.Checked = False
        txtFP.Text = regFPdef.Nombre
        txtRegIva.Text = regRIvadef.Nombre
        txtCoIng.Text = regCoIngdef.Nombre
        txtBanco.Text = ""
        txtBIC.Text = ""
        txtIBAN.Text = ""
        txtMandatoRef.Text = ""
        ' The mandate date starts at dateEjer in dd-MM-yyyy form, and regCli.MandatoFecha gets the
        ' same date.
        txtMandatoFecha.Text = Format(dateEjer, "dd-MM-yyyy")
        txtObservCliInt.Text = ""
        txtObservCliAlb.Text = ""
        txtObservCliFra.Text = ""
        txtFicha.Text = ""


        regCli.Cl_Id = 0
        regCli.Codigo = ""
        regCli.Cuenta = ""
        regCli.Nombre = ""
        regCli.Apellido1 = ""
        regCli.Apellido2 = ""
        regCli.Direccion = ""
        regCli.CodPostal = ""
        regCli.Poblacion = ""
        regCli.Provincia = ""
        regCli.NIF = ""
        regCli.Telefono1 = ""
        regCli.Telefono2 = ""
        regCli.WWW = ""
        regCli.Email = ""
        regCli.ImpAlbValor = True
        regCli.Banco = ""
        regCli.BIC = ""
        regCli.IBAN = ""
        regCli.MandatoRef = ""
        regCli.MandatoFecha = dateEjer
        regCli.CliAsJuridica = False
        regCli.ObservInt = ""
        regCli.ObservAlb = ""
        regCli.ObservFra = ""
        regCli.FP_Id = regFPdef.FP_Id
        regCli.RIva_Id = regRIvadef.RIva_Id
        regCli.CoIng_Id = regCoIngdef.CoIng_Id

        ' mFichaChange stays false until something is typed or picked, so leaving a blank
        ' untouched card prompts nothing. mFichaNew routes the next save to the insert path.
        mAntReg = -1
        mFichaChange = False
        mFichaNew = True
        SelectItem = False

    End Sub

    Private Sub EliminarDatos()

        ' A blank new card has no database row to delete.
        If mFichaNew Then Exit Sub
        If dgvList.RowCount = 0 Then Exit Sub
        If IsNothing(dgvList.CurrentCell) Then Exit Sub

        Dim lngID As Long
        Dim strCode As String
        Dim strNom As String
        Dim strSQL As String
        Dim strMensaje As String

        Try

            ' The client to delete is the grid's current row, read before the confirmation so the
            ' message can name it.
            lngID = dgvList.Item("Cl_Id", dgvList.CurrentCell.RowIndex).Value
            strCode = dgvList.Item("Codigo", dgvList.CurrentCell.RowIndex).Value
            strNom = dgvList.Item("Cuenta", dgvList.CurrentCell.RowIndex).Value
            strMensaje = "¿Desea Eliminar el Cliente?" & vbCrLf & vbCrLf & strCode & " - " & strNom
            If MsgBox(strMensaje, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

            Me.Cursor = Cursors.WaitCursor

            strSQL = "DELETE FROM Clientes WHERE Cl_Id = " & lngID.ToString
            Dim cmdExe As MySqlCommand = New MySqlCommand(strSQL, myConn)
            ' Opens the shared connection only if it was closed and closes it again afterwards.
            ' The Catch closes it too when the delete fails.
            If myConn.State = ConnectionState.Closed Then
                myConn.Open()
            End If
            cmdExe.ExecuteNonQuery()
            If myConn.State = ConnectionState.Open Then
                myConn.Close()
            End If

            ' Fill only adds or refreshes rows, so the list is emptied first or the deleted client
            ' would stay in it.
            dsBase.Tables("CoClientes").Clear()
            daFicha.Fill(dsBase, "CoClientes")

            mFichaChange = False
            mFichaNew = False

            ' An emptied list falls back to a blank new card. Otherwise the first row is selected
            ' and loaded, which differs from mAntReg because the deleted id is gone from the list.
            If dgvList.RowCount = 0 Then
                Call BorrarDatos()
            Else
                dgvList.FirstDisplayedScrollingRowIndex = 0
                dgvList.CurrentCell = dgvList.Item("Cuenta", 0)
                Call MostrarDatos()
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            If myConn.State = ConnectionState.Open Then myConn.Close()
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shared by every edit box. Selecting all lets typing replace the whole value.
    ''' </summary>
    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus
        Dim nControl As TextBox
        nControl = CType(sender, TextBox)
        nControl.SelectAll()
    End Sub

    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown
        ' Any key, including ones that leave the text unchanged, marks the card as changed.
        mFichaChange = True
    End Sub

    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress

        Dim nControl As TextBox
        nControl = CType(sender, TextBox)
        mFichaChange = True

        ' Backspace is always allowed and skips the special cases below.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub

        ' A Space typed over selected text does not replace it. It moves the caret to the end and
        ' is swallowed. For example, after focus selects "Madrid", Space leaves "Madrid" with the
        ' caret after the last letter.
        If nControl.SelectedText.Length > 0 Then
            If e.KeyChar = Convert.ToChar(Keys.Space) Then
                nControl.SelectionLength = 0
                nControl.SelectionStart = nControl.TextLength
                e.Handled = True
                Exit Sub
            End If
        End If

        Select Case nControl.Name
            Case "txtCodigo"
                ' Enter in the code box rewrites the text with ValCodigo and a length of 9, and
                ' the keystroke is consumed.
                If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                    Dim strCodigo As String
                    strCodigo = nControl.Text
                    strCodigo = ValCodigo(strCodigo, 9)
                    nControl.Text = strCodigo
                    e.Handled = True
                    Exit Sub
                ElseIf e.KeyChar = "." Then
                    ' Allows one dot only. With "43.1" already typed, a second "." is dropped.
                    If nControl.Text.IndexOf(".") >= 0 Then
                        e.Handled = True
                        Exit Sub
                    End If
                ElseIf e.KeyChar = "," Then
                    e.Handled = True
                    Exit Sub
                End If
        End Select

    End Sub

    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim strFiltro As String
        ' Escape closes the search without touching the current filter.
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        'Si la tecla pulsada es Intro
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Try
                ' Tables(0) is CoClientes, the first table filled at load, so the column name
                ' matches the grid's data.
                strFiltro = dgvList.Columns(mColumFiltro).Name
                If dsBase.Tables(0).Columns(strFiltro).DataType Is GetType(String) Then
                    ' Text columns match anywhere in the value, so "mad" on Poblacion gives
                    ' "Poblacion like '*mad*'". An empty box gives an empty filter and shows all
                    ' rows.
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        strFiltro = strFiltro & " like '*" & txtFind.Text & "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        ' On other columns a bare value becomes an equality test, such as "Col =
                        ' 5". Text containing =, < or > is appended as typed, so ">5" gives "Col
                        ' >5".
                        If txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                            strFiltro = strFiltro & " = " & txtFind.Text
                        Else
                            strFiltro = strFiltro & " " & txtFind.Text
                        End If
                    End If
                End If
                ' An invalid expression throws before Hide, so the panel stays open and the
                ' previous filter is kept.
                dsBase.Tables(0).DefaultView.RowFilter = strFiltro
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        ' The panel closes as soon as focus leaves the box, such as on a click elsewhere.
        If pnlFind.Visible = True Then pnlFind.Hide()
    End Sub

    Private Sub btnListRegIva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListRegIva.Click

        ' Opens the shared list window in VAT-regime mode as a modal dialog. Afterwards SelectItem
        ' says whether a regime was chosen, and regRIva supplies its id and name.
        frmFraListados.Listado = "RIva"
        frmFraListados.ShowDialog()
        If SelectItem Then
            ' SelectItem is reset so the next picker does not read a stale choice. The card is
            ' marked changed so the new id gets saved.
            SelectItem = False
            mFichaChange = True
            regCli.RIva_Id = regRIva.RIva_Id
            txtRegIva.Text = regRIva.Nombre
        End If

    End Sub

    Private Sub btnListFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFP.Click

        ' Same pattern as the VAT regime list, in payment-form mode, reading regFP.
        frmFraListados.Listado = "FP"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mFichaChange = True
            regCli.FP_Id = regFP.FP_Id
            txtFP.Text = regFP.Nombre
        End If

    End Sub

    Private Sub btnListCoIng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListCoIng.Click

        ' The accounts have no list of their own: their window is the picker, and regCoIng holds
        ' the chosen account.
        frmFraFichaCoIng.Tag = "Salir"
        frmFraFichaCoIng.ShowDialog()
        ' Same handshake as the other pickers: SelectItem is reset, then regCoIng supplies the id
        ' and name.
        If SelectItem Then
            SelectItem = False
            mFichaChange = True
            regCli.CoIng_Id = regCoIng.CoIng_Id
            txtCoIng.Text = regCoIng.Nombre
        End If

    End Sub


    Private Sub chkCliAsJuridica_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCliAsJuridica.CheckedChanged

        ' For a company the labels become company names and the second surname is hidden.
        ' GuardarDatos then builds Cuenta from Nombre alone.
        If chkCliAsJuridica.Checked Then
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

    ''' <summary>
    ''' Click fires only on user action, unlike CheckedChanged, so only the user marks the card
    ''' changed.
    ''' </summary>
    Private Sub chkCliAsJuridica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCliAsJuridica.Click
        mFichaChange = True
    End Sub

    Private Sub chkImpAlbValorado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImpAlbValorado.Click
        mFichaChange = True
    End Sub

    Private Sub btnMandatoRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMandatoRef.Click

        mFichaChange = True

        ' A reference is generated only when the box is empty; one already typed is kept and only
        ' cleaned below.
        If txtMandatoRef.Text = "" Then
            ' The date box is normalized first, so the reference uses the same date that the box
            ' then shows.
            txtMandatoFecha.Text = ValCDate(txtMandatoFecha.Text, "e", Now.Date)
            FechaMandato = ValCDate(txtMandatoFecha.Text, "yyyyMMdd", Now.Date)

            If chkCliAsJuridica.Checked = False Then
                strMensaje = txtNombre.Text & txtApellido1.Text & txtApellido2.Text
            Else
                strMensaje = txtNombre.Text
            End If

            ' Spaces, dots and commas are stripped from the name. For example, "Luis", "Gil" and
            ' "Paz" give "MDTOLuisGilPaz-" followed by the date in yyyyMMdd form.
            strMensaje = strMensaje.Trim
            strMensaje = strMensaje.Replace(" ", "")
            strMensaje = strMensaje.Replace(".", "")
            strMensaje = strMensaje.Replace(",", "")

            txtMandatoRef.Text = "MDTO" & strMensaje & "-" & FechaMandato

        End If

        ' Runs for both generated and typed references, turning characters such as Ñ into N and
        ' other disallowed ones into 0.
        txtMandatoRef.Text = CaracteresSEPA(txtMandatoRef.Text)

    End Sub

    Private Sub txtMandatoFecha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMandatoFecha.KeyPress

        ' The shared txtNombre_KeyPress is also attached to this box in Load, so both handlers see
        ' each key.
        mFichaChange = True

        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        ' Enter rewrites the text through ValCDate, with Now.Date as its fallback argument, and
        ' consumes the key.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtMandatoFecha.SelectionLength = 0
            txtMandatoFecha.Text = ValCDate(txtMandatoFecha.Text, "e", Now.Date)
            e.Handled = True
        Else
            ' Only digits and "/" can be typed here, although BorrarDatos writes the date with "-"
            ' separators.
            Dim strValidChars As String = "1234567890/"
            'Compruebo si el caracter esta en la cadena de caraceteres validos
            If strValidChars.IndexOf(e.KeyChar) = -1 Then e.Handled = True

        End If

    End Sub

    Private Sub txtMandatoFecha_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMandatoFecha.LostFocus

        txtMandatoFecha.SelectionLength = 0
        ' The same normalization as Enter runs when focus leaves, so GuardarDatos usually meets
        ' normalized text in CDate.
        txtMandatoFecha.Text = ValCDate(txtMandatoFecha.Text, "e", Now.Date)

    End Sub

    ''' <summary>
    ''' Returns the text with the same length, keeping letters in their original case, digits and
    ''' the listed punctuation. Ñ and Ç are mapped to N and C first, and any other character becomes
    ''' "0". For example, "José-1" becomes "Jos0-1", and an empty string returns "".
    ''' </summary>
    Private Function CaracteresSEPA(ByVal cadena As String) As String

        cadena = Replace(cadena, "Ñ", "N")
        cadena = Replace(cadena, "ñ", "n")
        cadena = Replace(cadena, "Ç", "C")
        cadena = Replace(cadena, "ç", "c")

        Dim strResultado As String = ""

        For i As Integer = 1 To Len(cadena)
            ' The case-insensitive test uses an uppercased copy, but the character appended is the
            ' original one.
            Dim strCaracter As String = UCase(Mid(cadena, i, 1))
            If strCaracter = "A" OrElse strCaracter = "B" OrElse strCaracter = "C" OrElse strCaracter = "D" OrElse _
               strCaracter = "E" OrElse strCaracter = "F" OrElse strCaracter = "G" OrElse strCaracter = "H" OrElse _
               strCaracter = "I" OrElse strCaracter = "J" OrElse strCaracter = "K" OrElse strCaracter = "L" OrElse _
               strCaracter = "M" OrElse strCaracter = "N" OrElse strCaracter = "O" OrElse strCaracter = "P" OrElse _
               strCaracter = "Q" OrElse strCaracter = "R" OrElse strCaracter = "S" OrElse strCaracter = "T" OrElse _
               strCaracter = "U" OrElse strCaracter = "V" OrElse strCaracter = "W" OrElse strCaracter = "X" OrElse _
               strCaracter = "Y" OrElse strCaracter = "Z" Then
                strResultado &= Mid(cadena, i, 1)
            Else
                If strCaracter = "0" OrElse strCaracter = "1" OrElse strCaracter = "2" OrElse strCaracter = "3" OrElse _
                   strCaracter = "4" OrElse strCaracter = "5" OrElse strCaracter = "6" OrElse strCaracter = "7" OrElse _
                   strCaracter = "8" OrElse strCaracter = "9" OrElse strCaracter = "/" OrElse strCaracter = "-" OrElse _
                   strCaracter = "?" OrElse strCaracter = ":" OrElse strCaracter = "(" OrElse strCaracter = ")" OrElse _
                   strCaracter = "." OrElse strCaracter = "," OrElse strCaracter = "â€˜" OrElse strCaracter = "+" OrElse _
                   strCaracter = " " Then
                    strResultado &= Mid(cadena, i, 1)
                Else
                    strResultado &= "0"
                End If
            End If
        Next

        Return strResultado

    End Function

End Class

' Sets up and drives the invoice editing form. On load it configures four grids (detail lines, Iva
' summary, Vtos and Albaranes), fills the detail grid with ten blank numbered lines, and then
' starts a new invoice. Toolbar clicks are dispatched by the item's caption text. When
' mFichaChange is set, the user is asked to save before most actions run. The payment-method and
' client pickers open modal dialogs, check the shared SelectItem flag, and copy the chosen shared
' record (regFP, regCli) into the form's own mregFP and mregCli. They then update the ids held in
' mregFra, call Recalcular and mark the form as changed.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

    Private WithEvents currentEditor As Control

    ''' <summary>
    ''' Offers a save before the form closes, but only when mFichaChange says there are unsaved
    ''' edits; answering No closes without saving.
    ''' </summary>
    Private Sub frmFraFactura_FormClosing(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                GuardarFactura()
            End If
        End If

        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Builds every grid by code, in a fixed order: form placement, then the detail grid, the Iva
    ''' grid, the Vtos grid and the Albaranes grid, then tooltips and key handlers, and finally a
    ''' new empty invoice.
    ''' </summary>
    Private Sub frmFraFactura_Load(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles MyBase.Load

        ''Parametros para el formulario y la conexion
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        ' Showing the maximized MDI child and pumping messages first lets the form paint before
        ' the slower grid setup runs under the wait cursor.
        Me.Show()
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor

        ''Configurar DataGridView dgvDetalles
        dgvDetalles.RowHeadersVisible = False
        ' Single-cell selection and no user-added or resized rows keep the detail grid at the
        ' fixed set of lines created further down.
        dgvDetalles.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvDetalles.MultiSelect = False
        dgvDetalles.AllowUserToAddRows = False
        dgvDetalles.AllowUserToResizeColumns = False
        dgvDetalles.AllowUserToResizeRows = False

        ''Nombres de las Columnas 
        ' Col 0
        dgvDetalles.Columns.Add("LineaFra", "Nº")
        ' Col 1        
        dgvDetalles.Columns.Add("Doc", "Doc")
        ' Col 2        
        dgvDetalles.Columns.Add("Fam_Id", "Fam_Id")
        ' Col 3        
        dgvDetalles.Columns.Add("Fam", "Fam")
        ' Col 4        
        dgvDetalles.Columns.Add("Prod_Id", "Prod_Id")
        ' Col 5        
        dgvDetalles.Columns.Add("Codigo", "Codigo")
        ' Col 6        
        dgvDetalles.Columns.Add("Concepto", "Concepto   (Listado = F3)")
        ' Col 7        
        dgvDetalles.Columns.Add("Unidades", "Unidades")
        ' Col 8        
        dgvDetalles.Columns.Add("Precio", "Precio")
        ' Col 9        
        dgvDetalles.Columns.Add("Dto", "% Dto")
        ' Col 10        
        dgvDetalles.Columns.Add("Importe", "Importe")
        ' Col 11        
        dgvDetalles.Columns.Add("Iva_Id", "Iva_Id")
        ' Col 12        
        dgvDetalles.Columns.Add("Iva", "% Iva")
        ' Col 13      
        dgvDetalles.Columns.Add("LineaAlb", "LineaAlb")
        ' Col 14      
        dgvDetalles.Columns.Add("Fra_Id", "Fra_Id")
        ' Col 15      
        dgvDetalles.Columns.Add("Alb_Id", "Alb_Id")

        ''Tamaño de Columnas
        dgvDetalles.Columns("LineaFra").Width = 25 * 1
        ' Widths are multiples of a 25-pixel unit, so each column's size reads as a unit count.
        dgvDetalles.Columns("Doc").Width = 25 * 1
        ' Hidden id columns keep each line's keys alongside the visible text, without showing them
        ' to the user.
        dgvDetalles.Columns("Fam_Id").Visible = False
        dgvDetalles.Columns("Fam").Width = 25 * 2       ' 50
        dgvDetalles.Columns("Prod_Id").Visible = False
        dgvDetalles.Columns("Codigo").Width = 25 * 4     ' 100
        dgvDetalles.Columns("Concepto").Width = 25 * 10   ' 250

        dgvDetalles.Columns("Unidades").Width = 25 * 4   ' 100
        dgvDetalles.Columns("Precio").Width = 25 * 4   ' 100
        dgvDetalles.Columns("Dto").Width = 25 * 2       ' 50
        dgvDetalles.Columns("Importe").Width = 25 * 4   ' 100

        dgvDetalles.Columns("Iva_Id").Visible = False
        dgvDetalles.Columns("Iva").Width = 25 * 2       ' 50

        dgvDetalles.Columns("LineaAlb").Visible = False
        dgvDetalles.Columns("Fra_Id").Visible = False
        dgvDetalles.Columns("Alb_Id").Visible = False

        ''Formato de Columnas
        dgvDetalles.Columns("Unidades").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' "#,##0.00" shows grouped thousands and two decimals, so 1234.5 displays as 1,234.50,
        ' using the current culture's separators.
        dgvDetalles.Columns("Unidades").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Precio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Precio").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Dto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Dto").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Iva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Iva").DefaultCellStyle.Format = "#,##0.00"

        ''ReadOnly en columnas        
        dgvDetalles.Columns("LineaFra").ReadOnly = True
        dgvDetalles.Columns("Fam").ReadOnly = True
        dgvDetalles.Columns("Codigo").ReadOnly = True
        dgvDetalles.Columns("Importe").ReadOnly = True
        dgvDetalles.Columns("Iva").ReadOnly = True

        ''Que no permita ordenar las Columnas        
        For Each dgCol As DataGridViewColumn In dgvDetalles.Columns
            ' Disabling sorting keeps the displayed row order equal to the line numbers written
            ' into LineaFra.
            dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ''Crear Lineas Vacias
        dgvDetalles.RowCount = 10
        ' Linea Nº en LineaFra
        For Each dRow As DataGridViewRow In dgvDetalles.Rows
            ' Row indexes start at 0, so the lines are numbered 1 to 10; every line starts with
            ' Doc set to "T".
            dRow.Cells("LineaFra").Value = dRow.Index + 1
            dRow.Cells("Doc").Value = "T"
        Next

        ''Situar la primera Celda
        If dgvDetalles.RowCount > 0 Then
            dgvDetalles.FirstDisplayedScrollingRowIndex = 0
            dgvDetalles.CurrentCell = dgvDetalles.Item("LineaFra", 0)
        End If

        ''Configurar DataGridView dgvIvas
        dgvIvas.RowHeadersVisible = False
        dgvIvas.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvIvas.MultiSelect = False
        ' The Iva summary is display-only; it is read-only and has no user-editable columns.
        dgvIvas.ReadOnly = True
        dgvIvas.AllowUserToAddRows = False
        dgvIvas.AllowUserToResizeColumns = False
        dgvIvas.AllowUserToResizeRows = False

        ''Nombres de las Columnas
        ' Col 0        
        dgvIvas.Columns.Add("Base", "Base Imp")
        ' Col 1        
        dgvIvas.Columns.Add("Iva", "% Iva")
        ' Col 2        
        dgvIvas.Columns.Add("cIva", "Cuota")
        ' Col 3        
        dgvIvas.Columns.Add("Rec", "% Rec")
        ' Col 4        
        dgvIvas.Columns.Add("cRec", "Cuota")

        ''Tamaño de Columnas
        dgvIvas.Columns("Base").Width = 25 * 4   ' 100
        dgvIvas.Columns("Iva").Width = 25 * 2       ' 50
        dgvIvas.Columns("cIva").Width = 25 * 4   ' 100
        dgvIvas.Columns("Rec").Width = 25 * 2       ' 50
        dgvIvas.Columns("cRec").Width = 25 * 4   ' 100

        ''Formato de Columnas
        dgvIvas.Columns("Base").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("Base").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("Iva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("Iva").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("cIva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("cIva").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("Rec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("Rec").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("cRec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("cRec").DefaultCellStyle.Format = "#,##0.00"

        ''Que no permita ordenar las Columnas        
        For Each dgCol As DataGridViewColumn In dgvIvas.Columns
            ' Sorting is disabled here for the same reason as in the detail grid.
            dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ''Situar la primera Celda
        If dgvIvas.RowCount > 0 Then
            ' At load time no rows have been added to this grid and AllowUserToAddRows is off, so
            ' this branch is skipped.
            dgvIvas.FirstDisplayedScrollingRowIndex = 0
            dgvIvas.CurrentCell = dgvIvas.Item("Base", 0)
        End If


        ''Configurar DataGridView dgvVtos
        dgvVtos.RowHeadersVisible = False
        dgvVtos.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvVtos.MultiSelect = False
        dgvVtos.ReadOnly = True
        dgvVtos.AllowUserToAddRows = False
        dgvVtos.AllowUserToResizeColumns = False
        dgvVtos.AllowUserToResizeRows = False

        ''Nombres de las Columnas
        ' Col 0        
        dgvVtos.Columns.Add("FechaVto", "Fecha Vto")
        ' Col 1        
        dgvVtos.Columns.Add("NPlazo", "N Plazo")
        ' Col 2        
        dgvVtos.Columns.Add("TPlazo", "T Plazo")
        ' Col 3        
        dgvVtos.Columns.Add("ImpVto", "Importe")

        ''Tamaño de Columnas
        dgvVtos.Columns("FechaVto").Width = 25 * 4   ' 100
        dgvVtos.Columns("NPlazo").Width = 25 * 2        ' 50
        dgvVtos.Columns("TPlazo").Width = 25 * 2        ' 50
        dgvVtos.Columns("ImpVto").Width = 25 * 4   ' 100

        ''Formato de Columnas
        dgvVtos.Columns("FechaVto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Format "d" renders the due date as a culture short date.
        dgvVtos.Columns("FechaVto").DefaultCellStyle.Format = "d"
        dgvVtos.Columns("NPlazo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Whole-number format with no decimals for the two plazo columns.
        dgvVtos.Columns("NPlazo").DefaultCellStyle.Format = "#,##0"
        dgvVtos.Columns("TPlazo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("TPlazo").DefaultCellStyle.Format = "#,##0"
        dgvVtos.Columns("ImpVto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("ImpVto").DefaultCellStyle.Format = "#,##0.00"

        ''Que no permita ordenar las Columnas        
        For Each dgCol As DataGridViewColumn In dgvVtos.Columns
            dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ''Situar la primera Celda
        If dgvVtos.RowCount > 0 Then
            ' As with the Iva grid, this grid has no rows during load, so this branch does not
            ' execute.
            dgvVtos.FirstDisplayedScrollingRowIndex = 0
            dgvVtos.CurrentCell = dgvDetalles.Item("FechaVto", 0)
        End If


        ''Configurar DataGridView dgvAlbaranes
        dgvAlbaranes.RowHeadersVisible = False
        ' Full-row selection lets the user pick a whole Albaran row, which is what the Quitar
        ' button's tooltip refers to.
        dgvAlbaranes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvAlbaranes.MultiSelect = False
        dgvAlbaranes.ReadOnly = True
        dgvAlbaranes.AllowUserToAddRows = False
        dgvAlbaranes.AllowUserToResizeColumns = False
        dgvAlbaranes.AllowUserToResizeRows = False

        ''Nombres de las Columnas
        ' Col 0        
        dgvAlbaranes.Columns.Add("Numero", "Numero")
        ' Col 1        
        dgvAlbaranes.Columns.Add("Fecha", "Fecha")
        ' Col 2        
        dgvAlbaranes.Columns.Add("Base", "Base")
        ' Col 3        
        dgvAlbaranes.Columns.Add("Importe", "Importe")

        ''Tamaño de Columnas
        dgvAlbaranes.Columns("Numero").Width = 25 * 4   ' 100
        dgvAlbaranes.Columns("Fecha").Width = 25 * 4   ' 100
        dgvAlbaranes.Columns("Base").Width = 25 * 4  ' 100
        dgvAlbaranes.Columns("Importe").Width = 25 * 4  ' 100

        ''Formato de Columnas
        dgvAlbaranes.Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Numero").DefaultCellStyle.Format = "#,##0"
        dgvAlbaranes.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvAlbaranes.Columns("Fecha").DefaultCellStyle.Format = "d"
        dgvAlbaranes.Columns("Base").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Base").DefaultCellStyle.Format = "#,##0.00"
        dgvAlbaranes.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"

        ''Que no permita ordenar las Columnas        
        For Each dgCol As DataGridViewColumn In dgvAlbaranes.Columns
            dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ''Situar la primera Celda
        If dgvAlbaranes.RowCount > 0 Then
            ' This grid is also empty at load, so this branch is skipped.
            dgvAlbaranes.FirstDisplayedScrollingRowIndex = 0
            dgvAlbaranes.CurrentCell = dgvDetalles.Item("Numero", 0)
        End If

        ''ReadOnly para ObservCliente
        txtObservCliente.ReadOnly = True

        ''Botones de Formulario
        ToolTipbtnFechaFra.SetToolTip(btnFechaFra, "Poner Fecha Actual")
        ToolTipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        ToolTipbtnListFP.SetToolTip(btnListFP, "Listado Formas de Pago")
        ToolTipbtnAñadirAlbaran.SetToolTip(btnAñadirAlbaran, "Añadir Albaran. Listado de Albaranes")
        ToolTipbtnQuitarAlbaran.SetToolTip(btnQuitarAlbaran, "Quitar el Albaran seleccionado")

        ' A KeyPress in any client field is routed to the client-list handler. Typing in these
        ' boxes opens the client picker instead of editing the text. KeyPressEventArgs is accepted
        ' because it derives from EventArgs.
        AddHandler txtCliCodigo.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliNombre.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliDireccion.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliNIF.KeyPress, AddressOf btnListClientes_Click

        ''Nueva Factura
        NuevaFactura()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Toolbar dispatcher keyed on the clicked item's caption, so renaming a toolbar item's text
    ''' changes which branch runs.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        ' Guardar is excluded because it saves anyway, and Eliminar because the edits are about to
        ' be discarded. Every other item, including Salir, first offers to save pending changes.
        If mFichaChange And _
            e.ClickedItem.Text <> "Eliminar" And _
            e.ClickedItem.Text <> "Guardar" Then

            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                GuardarFactura()
                ' After saving, a positive mregFra.numero reloads the stored invoice so the form
                ' shows what was written.
                If mregFra.numero > 0 Then AbrirFactura(mregFra.numero)
            End If

        End If

        Select Case e.ClickedItem.Text
            Case "Abrir"

                ' The Listado property selects which list the shared listing dialog shows; the
                ' dialog is modal, so execution waits here until it closes.
                frmFraListados.Listado = "Facturas"
                frmFraListados.ShowDialog()

                '' Lo leido en frmFraListados lo pasamos a regFra
                If SelectItem Then
                    frmFraMensaje.lblMensaje.Text = "Abriendo la Factura numero : " & regFra.numero.ToString & vbCrLf & vbCrLf & "¡Espere por favor!"
                    frmFraMensaje.Show()

                    '' abrir factura con regFra
                    AbrirFactura(regFra.numero)

                    SelectItem = False

                    frmFraMensaje.Close()
                End If

            Case "Nuevo"

                ' Resets the form to a blank invoice.
                NuevaFactura()

            Case "Nuevo cDatos"

                ' Alternative new-invoice path that goes through NuevaFacturaDat instead of
                ' NuevaFactura.
                NuevaFacturaDat()

            Case "Guardar"

                ' The message window and wait cursor wrap the save and the reload that follows it.
                Me.Cursor = Cursors.WaitCursor

                frmFraMensaje.lblMensaje.Text = "Guardando la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
                frmFraMensaje.Show()

                GuardarFactura()
                If mregFra.numero > 0 Then AbrirFactura(mregFra.numero)

                frmFraMensaje.Close()

                Me.Cursor = Cursors.Default

            Case "Eliminar"

                ' Deletion applies only to an invoice that has a positive number; otherwise the
                ' click does nothing.
                If mregFra.numero > 0 Then

                    Dim msg As String
                    ' The chkVtos checkbox decides whether the Vtos are deleted with the invoice.
                    ' It changes only the last sentence of the prompt and the third argument
                    ' passed to EliminarFactura.
                    If chkVtos.Checked = True Then
                        msg = "¿Desea Eliminar la Factura?" & vbCrLf & vbCrLf
                        msg = msg & "Se Eliminará la Factura. Los Albaranes NO se Eliminan." & vbCrLf & vbCrLf
                        msg = msg & "Se Eliminarán los Vencimientos de la Factura."
                    Else
                        msg = "¿Desea Eliminar la Factura?" & vbCrLf & vbCrLf
                        msg = msg & "Se Eliminará la Factura. Los Albaranes NO se Eliminan." & vbCrLf & vbCrLf
                        msg = msg & "NO se Eliminarán los Vencimientos de la Factura."
                    End If

                    If MsgBox(msg, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then

                        Me.Cursor = Cursors.WaitCursor

                        frmFraMensaje.lblMensaje.Text = "Eliminando la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
                        frmFraMensaje.Show()

                        '' Eliminar Factura  - Dejando Albaranes
                        EliminarFactura(mregFra.numero, 0, chkVtos.Checked)

                        ' After a deletion the form switches to a blank invoice, so no deleted
                        ' data stays on screen.
                        NuevaFactura()

                        frmFraMensaje.Close()

                        Me.Cursor = Cursors.Default

                    End If
                End If

            Case "Imprimir"

                ' The printing form receives the current invoice number converted to Integer and
                ' the document kind as text.
                frmFraImpresos.Numero = CInt(mregFra.numero)
                frmFraImpresos.PrintDoc = "Factura"
                frmFraImpresos.Show()

            Case "Salir"

                ' The user has already been asked about saving above, so the flag is cleared to
                ' stop FormClosing from asking a second time.
                mFichaChange = False
                Me.Close()

        End Select

    End Sub

    ''' <summary>
    ''' Picks a payment method from the shared listing dialog and applies it to the invoice in
    ''' memory.
    ''' </summary>
    Private Sub btnListFP_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnListFP.Click

        ' "FP" selects the payment-method list; a selection comes back in the shared regFP.
        frmFraListados.Listado = "FP"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            ' Copies the shared record into the form's own mregFP and stores its id on the
            ' invoice, then recalculates with the new payment method and marks the invoice as
            ' changed.
            mregFP = regFP
            ' Guaardar FP_Id
            mregFra.FP_Id = regFP.FP_Id
            ' Escribir FP
            txtFP.Text = mregFP.Nombre

            'Calcular 
            Recalcular()

            'Controlar Cambios en ficha
            mFichaChange = True
        End If

    End Sub

    ''' <summary>
    ''' Picks a client through the client form, fills every client field on the invoice, and loads
    ''' that client's payment method.
    ''' </summary>
    Private Sub btnListClientes_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles btnListClientes.Click

        ' Tag "Salir" is set before the modal client form opens; the chosen client comes back in
        ' the shared regCli when SelectItem is set.
        frmFraFichaClientes.Tag = "Salir"
        frmFraFichaClientes.ShowDialog()

        If SelectItem Then
            mregCli = regCli

            ' Guardar FP_Id y RIva_Id antes de Grabar Factura 
            mregFra.FP_Id = mregCli.FP_Id   '' IMPORTANTE
            mregFra.RIva_Id = mregCli.RIva_Id

            ' Escribir Cliente
            txtCliCodigo.Text = mregCli.Codigo
            ' Juridical clients show only Nombre; for others, both surnames are appended with
            ' single spaces.
            If mregCli.CliAsJuridica Then
                txtCliNombre.Text = mregCli.Nombre
            Else
                txtCliNombre.Text = mregCli.Nombre & " " & mregCli.Apellido1 & " " & mregCli.Apellido2
            End If
            txtCliDireccion.Text = mregCli.Direccion
            txtCliNIF.Text = mregCli.NIF
            txtBanco.Text = mregCli.Banco
            txtBIC.Text = mregCli.BIC
            txtIBAN.Text = mregCli.IBAN
            txtObservCliente.Text = mregCli.ObservInt
            txtObservFacturaImp.Text = mregCli.ObservFra


            '' Escribir FP
            Dim dsx As DataSet
            Dim SQLcmd As String
            Dim dbAdapter As MySqlDataAdapter
            Dim row As DataRow

            dsx = New DataSet
            ' The parameterized query looks up the client's payment method by id.
            SQLcmd = "SELECT * FROM FP WHERE FP_Id = @FP_Id"
            dbAdapter = New MySqlDataAdapter(SQLcmd, myConn)
            dbAdapter.SelectCommand.Parameters.AddWithValue("@FP_Id", mregCli.FP_Id)
            dbAdapter.Fill(dsx, "FP")

            ' When no FP row matches the client's FP_Id, every field is taken from regFPdef. For
            ' example, a client with FP_Id 7 and no row 7 in FP ends up with regFPdef's id and
            ' name.
            If dsx.Tables("FP").Rows.Count = 0 Then
                mregFP.FP_Id = regFPdef.FP_Id
                mregFP.Nombre = regFPdef.Nombre
                mregFP.Plazos = regFPdef.Plazos
                mregFP.PDias = regFPdef.PDias
                mregFP.MDias = regFPdef.MDias
                mregFP.DM = regFPdef.DM

            Else
                row = dsx.Tables("FP").Rows(0)
                ' The first matching row is converted field by field into mregFP.
                mregFP.FP_Id = CLng(row.Item("FP_Id"))
                mregFP.Nombre = CStr(row.Item("Nombre"))
                mregFP.Plazos = CInt(row.Item("Plazos"))
                mregFP.PDias = CInt(row.Item("PDias"))
                mregFP.MDias = CInt(row.Item("MDias"))
                mregFP.DM = CStr(row.Item("DM"))

                row = Nothing

            End If

            ' Guaardar FP_Id
            mregFra.FP_Id = mregFP.FP_Id
            ' Escribir FP
            txtFP.Text = mregFP.Nombre


            'Calcular 
            Recalcular()


            'Controlar Cambios en ficha
            mFichaChange = True

            ' Vaciar Dataset y Descargar Datatable
            Try
                ' Releases the temporary DataSet and adapter; any error during cleanup is caught
                ' and ignored.
                dsx.Tables.Clear()
                dbAdapter.Dispose()
                dsx.Dispose()
            Catch ex As Exception
            End Try
        End If

    End Sub


End Class

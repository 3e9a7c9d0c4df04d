Imports MySql.Data.MySqlClient

''' <summary>
''' Campañas: bloques de lineas fijas (CFra cabecera, CDFra lineas) que la factura añade con
''' "Listado de Campañas" o, si su Doc es "F" o "T", con "Añadir Campañas Activas" e "Insertar
''' Campañas" al facturar albaranes. La lista (primera pestaña) y la campaña con sus lineas
''' (segunda pestaña) trabajan sobre la tabla CFra de un DataSet y un solo adaptador.
''' </summary>
Public Class frmFraCampañas

    ''' <summary>
    ''' Holds only the CFra table. The list grid is bound to its DefaultView, so a list row index is
    ''' used directly as a DefaultView index by MostrarDatos, GuardarDatos and EliminarDatos.
    ''' </summary>
    Private dsBase As DataSet
    ''' <summary>
    ''' Its insert, update and delete commands come from a command builder in Load. GuardarDatos
    ''' attaches its transaction to all three before calling Update.
    ''' </summary>
    Private daFicha As MySqlDataAdapter
    ''' <summary>CFra_Id de la campaña mostrada; -1 obliga a cargarla de nuevo.</summary>
    Private mAntReg As Long
    ''' <summary>
    ''' Set by any edit to the text boxes or detail cells. The tab switch, the toolbar and closing
    ''' ask to save while it is True, and GuardarDatos returns at once while it is False.
    ''' </summary>
    Private mFichaChange As Boolean
    ''' <summary>
    ''' True after BorrarDatos. It makes GuardarDatos add a CFra row instead of editing the current
    ''' one, stops the tab switch from loading the selected campaign over the blank form, and makes
    ''' EliminarDatos do nothing.
    ''' </summary>
    Private mFichaNew As Boolean

#Region " Form "

    ''' <summary>
    ''' Closing asks to save pending changes. Whatever the answer, and even if the save shows an
    ''' error, the form still closes.
    ''' </summary>
    Private Sub frmFraCampañas_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
            End If
        End If
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the adapter and grids, then sets mAntReg to -1 so that the first visit to the second
    ''' tab loads the selected campaign.
    ''' </summary>
    Private Sub frmFraCampañas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim daBuilder As MySqlCommandBuilder

        'declaramos y completamos el dataAdapter de las cabeceras
        daFicha = New MySqlDataAdapter("SELECT * FROM CFra", myConn)
        ' The builder derives the three commands from the SELECT * and the schema. The generated
        ' update and delete commands need CFra to have a primary key.
        daBuilder = New MySqlCommandBuilder(daFicha)
        daFicha.UpdateCommand = daBuilder.GetUpdateCommand
        daFicha.InsertCommand = daBuilder.GetInsertCommand
        daFicha.DeleteCommand = daBuilder.GetDeleteCommand

        dsBase = New DataSet
        ' FillSchema runs before Fill so that the table has its key and column constraints. The
        ' later Fill calls, made without Clear, then refresh rows by key instead of duplicating
        ' them.
        daFicha.FillSchema(dsBase, SchemaType.Source, "CFra")
        daFicha.Fill(dsBase, "CFra")

        dgvList.DataSource = dsBase.Tables("CFra").DefaultView
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeRows = False

        dgvList.Columns("CFra_Id").Visible = False
        dgvList.Columns("Nombre").Width = 300
        dgvList.Columns("Doc").Width = 50

        ' Giving the list a current cell gives MostrarDatos and EliminarDatos a row index to work
        ' from. An empty table leaves the list with no current cell.
        If dgvList.RowCount > 0 Then
            dgvList.CurrentCell = dgvList("Nombre", 0)
        End If

        'Constiende en maximo de caracteres
        txtNombre.MaxLength = 50
        ' Doc is a single upper-case letter. txtDoc_KeyPress limits typing to A, F or T.
        txtDoc.MaxLength = 1
        txtDoc.CharacterCasing = CharacterCasing.Upper

        ''Configurar DataGridView dgvDetalles, como las lineas de la factura
        dgvDetalles.RowHeadersVisible = False
        dgvDetalles.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvDetalles.MultiSelect = False
        dgvDetalles.AllowUserToAddRows = False
        dgvDetalles.AllowUserToResizeRows = False

        ' The column order and names match the fields read by MostrarLineas and ListadoProductos
        ' and written by GuardarDatos.
        dgvDetalles.Columns.Add("Linea", "Nº")
        dgvDetalles.Columns.Add("Fam_Id", "Fam_Id")
        dgvDetalles.Columns.Add("Fam", "Fam")
        dgvDetalles.Columns.Add("Prod_Id", "Prod_Id")
        dgvDetalles.Columns.Add("Codigo", "Codigo")
        dgvDetalles.Columns.Add("Concepto", "Concepto   (Listado = F3)")
        dgvDetalles.Columns.Add("Unidades", "Unidades")
        dgvDetalles.Columns.Add("Precio", "Precio")
        dgvDetalles.Columns.Add("Dto", "% Dto")
        dgvDetalles.Columns.Add("Importe", "Importe")
        dgvDetalles.Columns.Add("Iva_Id", "Iva_Id")
        dgvDetalles.Columns.Add("Iva", "% Iva")

        dgvDetalles.Columns("Linea").Width = 25 * 1
        dgvDetalles.Columns("Fam_Id").Visible = False
        dgvDetalles.Columns("Fam").Width = 25 * 2
        dgvDetalles.Columns("Prod_Id").Visible = False
        dgvDetalles.Columns("Codigo").Width = 25 * 4
        dgvDetalles.Columns("Concepto").Width = 25 * 10
        dgvDetalles.Columns("Unidades").Width = 25 * 3
        dgvDetalles.Columns("Precio").Width = 25 * 3
        dgvDetalles.Columns("Dto").Width = 25 * 2
        dgvDetalles.Columns("Importe").Width = 25 * 4
        dgvDetalles.Columns("Iva_Id").Visible = False
        dgvDetalles.Columns("Iva").Width = 25 * 2

        ' This format only shapes numeric values. Cells set by CellEndEdit already hold formatted
        ' text.
        For Each nCol As String In New String() {"Unidades", "Precio", "Dto", "Importe", "Iva"}
            dgvDetalles.Columns(nCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgvDetalles.Columns(nCol).DefaultCellStyle.Format = "#,##0.00"
        Next

        ' Importe e Iva salen de las otras celdas y de los listados, no se escriben
        dgvDetalles.Columns("Linea").ReadOnly = True
        dgvDetalles.Columns("Fam").ReadOnly = True
        dgvDetalles.Columns("Codigo").ReadOnly = True
        dgvDetalles.Columns("Importe").ReadOnly = True
        dgvDetalles.Columns("Iva").ReadOnly = True

        ' Sin ordenar: el orden de las filas es el de Linea
        For Each dgCol As DataGridViewColumn In dgvDetalles.Columns
            dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' These flags are set after all the setup, so the form starts with no pending changes.
        mAntReg = -1
        mFichaChange = False
        mFichaNew = False

        ' Only shows the name of the list row just entered, which dgvList_RowEnter writes.
        txtFicha.ReadOnly = True

        TabControl1.SelectedIndex = 0
    End Sub

#End Region

#Region " ToolStrip "

    ''' <summary>
    ''' The pending-changes prompt runs before the action. The flags are cleared even when the
    ''' answer is No, so "Salir" closes without FormClosing asking a second time.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        ' Eliminar y Guardar guardan por si mismos; los demas preguntan antes
        If mFichaChange And Not (e.ClickedItem.Text = "Eliminar") And Not (e.ClickedItem.Text = "Guardar") Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
            End If
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            Case "Nuevo"
                ' The tab switch happens while mFichaNew is still False, so it may load the
                ' selected campaign first. BorrarDatos then blanks the form and sets mFichaNew.
                TabControl1.SelectedIndex = 1
                BorrarDatos()
                txtNombre.Focus()

            Case "Guardar"
                ' GuardarDatos exits at once when nothing has changed, so answering Yes here with
                ' no edits does nothing.
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    GuardarDatos()
                End If

            Case "Eliminar"
                ' No save prompt is shown: pending edits are dropped, and EliminarDatos resets the
                ' flags.
                EliminarDatos()

            Case "Salir"
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Both buttons act on the current detail row, so nothing happens while the grid has no current
    ''' cell.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        If IsNothing(dgvDetalles.CurrentCell) Then Exit Sub
        If e.ClickedItem.Text = "Listado Productos" Then
            ListadoProductos()
        ElseIf e.ClickedItem.Text = "Eliminar Fila" Then
            ' La ultima fila que queda solo se puede vaciar
            If dgvDetalles.Rows.Count > 1 Then
                dgvDetalles.Rows.Remove(dgvDetalles.CurrentRow)
            End If
            For Each dvr As DataGridViewRow In dgvDetalles.Rows
                dvr.Cells("Linea").Value = dvr.Index + 1
            Next
            mFichaChange = True
        End If
        dgvDetalles.Focus()
    End Sub

    ''' <summary>
    ''' Returning to the second tab for the same campaign does not reload it, because MostrarDatos
    ''' returns early while mAntReg still holds that CFra_Id.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex > 0 Then
            If Not mFichaNew Then
                MostrarDatos()
            End If
        Else
            ' Leaving for the list asks to save, then clears the flags whatever the answer.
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

    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        TabControl1.SelectedIndex = 1
    End Sub

    Private Sub dgvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown
        If e.KeyCode = Keys.Enter Then TabControl1.SelectedIndex = 1
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter
        txtFicha.Text = ValString(dgvList.Item("Nombre", e.RowIndex).Value, 0, "")
    End Sub

    ''' <summary>
    ''' One handler for both text boxes. Setting the text from code in MostrarDatos or BorrarDatos
    ''' raises it too, which is why both reset mFichaChange after filling.
    ''' </summary>
    Private Sub txtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged, txtDoc.TextChanged
        mFichaChange = True
    End Sub

    Private Sub txtDoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDoc.KeyPress
        ' Las letras de Doc de las lineas de la factura: A, F o T
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        ' Only typed keys pass through here. Backspace is let through, and CharacterCasing turns a
        ' lower-case a, f or t into upper case.
        If "AaFfTt".IndexOf(e.KeyChar) < 0 Then e.Handled = True
    End Sub

    Private Sub dgvDetalles_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvDetalles.CellBeginEdit
        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Unidades", "Precio", "Dto"
                ' Las lineas de texto o sin familia no llevan unidades, precio ni descuento
                If ValString(dgvDetalles("Fam", e.RowIndex).Value, 0, "TEXT") = "TEXT" Then
                    e.Cancel = True
                    Exit Sub
                End If
        End Select

        ' Editar la ultima fila añade otra
        If e.RowIndex = dgvDetalles.RowCount - 1 Then
            dgvDetalles.Rows.Add()
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("Linea").Value = dgvDetalles.RowCount
        End If
        mFichaChange = True
    End Sub

    Private Sub dgvDetalles_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetalles.CellEndEdit
        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Concepto"
                ' Un concepto escrito en una linea sin producto la hace linea de texto, con el
                ' producto, la familia y el iva por defecto
                If ValString(dgvDetalles("Concepto", e.RowIndex).Value, 0, "") <> "" And ValString(dgvDetalles("Fam", e.RowIndex).Value, 0, "") = "" Then
                    dgvDetalles("Prod_Id", e.RowIndex).Value = regProddef.Prod_Id
                    dgvDetalles("Codigo", e.RowIndex).Value = regProddef.Codigo
                    dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                    dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                    dgvDetalles("Iva_Id", e.RowIndex).Value = regIvadef.Iva_Id
                End If
            Case "Unidades", "Precio", "Dto"
                ' The cell is rewritten as formatted text, not a number. Readers such as
                ' CalcularImporte and GuardarDatos therefore parse it back with ValCDbl. Importe
                ' is then recalculated for the row.
                If ValString(dgvDetalles(e.ColumnIndex, e.RowIndex).Value, 0, "") <> "" Then
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = ValCDbl(dgvDetalles(e.ColumnIndex, e.RowIndex).Value).ToString("#,##0.00")
                End If
                CalcularImporte(e.RowIndex)
        End Select
        mFichaChange = True
    End Sub

    Private Sub dgvDetalles_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvDetalles.KeyDown
        ' F3 does the same as the "Listado Productos" button.
        If e.KeyCode = Keys.F3 Then ListadoProductos()
    End Sub

#End Region

#Region " Mostrar - Guardar - Borrar - Eliminar Datos "

    ''' <summary>
    ''' Loads the header of the list's current row into regCFra and the text boxes, then loads its
    ''' lines from CDFra. It does nothing while the list tab is showing.
    ''' </summary>
    Private Sub MostrarDatos()
        Dim rowView As DataRowView

        If TabControl1.SelectedIndex = 0 Then Exit Sub
        Try
            If dsBase.Tables("CFra").DefaultView.Count = 0 Then
                BorrarDatos()
            Else
                ' Throws if the list has no current cell. The Catch only shows the message.
                rowView = dsBase.Tables("CFra").DefaultView(dgvList.CurrentCell.RowIndex)
                ' Skips the reload when this campaign is already shown. GuardarDatos, BorrarDatos
                ' and EliminarDatos set mAntReg to -1 to force the reload.
                If mAntReg = rowView("CFra_Id") Then Exit Sub

                regCFra.CFra_Id = CLng(rowView("CFra_Id"))
                regCFra.Nombre = ValString(rowView("Nombre"), 0, "")
                regCFra.Doc = ValString(rowView("Doc"), 0, "")

                txtNombre.Text = regCFra.Nombre
                txtDoc.Text = regCFra.Doc
                MostrarLineas()

                ' mAntReg is recorded only after the lines loaded, so a failed load is retried
                ' next time.
                mAntReg = regCFra.CFra_Id
            End If

            ' Filling the text boxes raised TextChanged, so the flags are reset afterwards.
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>Las lineas de la campaña, con la misma consulta que usa la factura.</summary>
    Private Sub MostrarLineas()
        ' The inner joins drop any CDFra line whose product, family or Iva row is missing. Lines
        ' come in Linea order, and LineasVacias renumbers them by position, so gaps in the stored
        ' numbers close up.
        Dim ds As New DataSet
        Dim lSql As String
        Dim pos As Integer

        lSql = "SELECT CDFra.Linea,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades,CDFra.Precio,CDFra.Dto,CDFra.Importe,Iva.Iva_Id,Iva.Iva"
        lSql += " FROM Iva INNER JOIN"
        lSql += " (CDFra INNER JOIN"
        lSql += " (Productos INNER JOIN Familias"
        lSql += " ON Productos.Fam_Id = Familias.Fam_Id)"
        lSql += " ON CDFra.Prod_Id = Productos.Prod_Id)"
        lSql += " ON Iva.Iva_Id = CDFra.Iva_Id"
        lSql += " WHERE CDFra.CFra_Id=@CFra_Id"
        lSql += " ORDER BY CDFra.Linea"
        Dim da As New MySqlDataAdapter(lSql, myConn)
        da.SelectCommand.Parameters.AddWithValue("@CFra_Id", regCFra.CFra_Id)
        da.Fill(ds, "DetCampañas")

        dgvDetalles.Rows.Clear()
        For Each drx As DataRow In ds.Tables("DetCampañas").Rows
            dgvDetalles.Rows.Add()
            pos = dgvDetalles.RowCount - 1
            dgvDetalles("Fam_Id", pos).Value = drx("Fam_Id")
            dgvDetalles("Fam", pos).Value = drx("Nombre")
            dgvDetalles("Prod_Id", pos).Value = drx("Prod_Id")
            dgvDetalles("Codigo", pos).Value = drx("Codigo")
            dgvDetalles("Concepto", pos).Value = drx("Concepto")
            dgvDetalles("Iva_Id", pos).Value = drx("Iva_Id")
            ' Rows of the TEXT family show only their description and leave the numeric cells
            ' empty.
            If drx("Nombre") <> "TEXT" Then
                dgvDetalles("Unidades", pos).Value = drx("Unidades")
                dgvDetalles("Precio", pos).Value = drx("Precio")
                dgvDetalles("Dto", pos).Value = drx("Dto")
                dgvDetalles("Importe", pos).Value = drx("Importe")
                dgvDetalles("Iva", pos).Value = drx("Iva")
            End If
        Next
        LineasVacias()
    End Sub

    ''' <summary>Como la factura nueva: al menos 10 lineas, numeradas desde 1.</summary>
    Private Sub LineasVacias()
        ' Pads the grid to 10 rows but never shortens it. For example, 3 stored lines give 10 rows
        ' with 3 filled, and 12 lines give 12 rows.
        If dgvDetalles.RowCount < 10 Then dgvDetalles.RowCount = 10
        For Each dRow As DataGridViewRow In dgvDetalles.Rows
            dRow.Cells("Linea").Value = dRow.Index + 1
        Next
    End Sub

    ''' <summary>El Importe como lo calcula la linea de la factura: Unidades x Precio, menos el % Dto.</summary>
    Private Sub CalcularImporte(ByVal i As Integer)
        ' Rounds to cents after the multiplication and again after the discount. For example, 3
        ' units at 12.50 give 37.50, and a 10% discount leaves 37.50 - 3.75 = 33.75. A discount of
        ' 0 or less is ignored.
        Dim dto, imp, pre, unid As Double

        unid = ValCDbl(dgvDetalles("Unidades", i).Value)
        pre = ValCDbl(dgvDetalles("Precio", i).Value)
        dto = ValCDbl(dgvDetalles("Dto", i).Value)
        imp = unid * pre
        imp = FormatNum(imp, 2, True)
        If dto > 0 Then
            imp = imp - (imp * dto / 100)
        End If
        imp = FormatNum(imp, 2, True)
        dgvDetalles("Importe", i).Value = imp
    End Sub

    ''' <summary>F3 o "Listado Productos": el producto de la linea, o su tipo de Iva en la columna % Iva.</summary>
    Private Sub ListadoProductos()
        ' The current column picks the list: in % Iva the VAT dialog opens, only for rows that are
        ' not TEXT, and anywhere else the product dialog opens. A choice is detected through the
        ' shared SelectItem flag, which is reset here.
        Dim i As Integer = dgvDetalles.CurrentRow.Index

        If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
            If ValString(dgvDetalles("Fam", i).Value, 0, "TEXT") <> "TEXT" Then
                frmFraFichaIVA.Tag = "Salir"
                frmFraFichaIVA.ShowDialog()
                If SelectItem Then
                    SelectItem = False
                    dgvDetalles("Iva_Id", i).Value = regIva.Iva_Id
                    dgvDetalles("Iva", i).Value = regIva.Iva
                    mFichaChange = True
                End If
            End If
        Else
            frmFraFichaProductos.Tag = "Salir"
            frmFraFichaProductos.ShowDialog()
            If SelectItem Then
                SelectItem = False
                dgvDetalles("Fam_Id", i).Value = regProd.Fam_Id
                dgvDetalles("Fam", i).Value = regProd.FNombre
                dgvDetalles("Prod_Id", i).Value = regProd.Prod_Id
                dgvDetalles("Codigo", i).Value = regProd.Codigo
                dgvDetalles("Concepto", i).Value = regProd.Nombre
                dgvDetalles("Iva_Id", i).Value = regProd.Iva_Id
                ' A TEXT product clears the numeric cells, so the row carries only its description
                ' and no Importe is calculated.
                If regProd.FNombre <> "TEXT" Then
                    dgvDetalles("Unidades", i).Value = regProd.Unidades
                    dgvDetalles("Precio", i).Value = regProd.Precio
                    dgvDetalles("Dto", i).Value = regProd.Dto
                    dgvDetalles("Iva", i).Value = regProd.Iva
                    CalcularImporte(i)
                Else
                    For Each nCol As String In New String() {"Unidades", "Precio", "Dto", "Importe", "Iva"}
                        dgvDetalles(nCol, i).Value = ""
                    Next
                End If
                ' Picking a product in the last row appends a row, as starting an edit there does.
                If i = dgvDetalles.RowCount - 1 Then
                    dgvDetalles.Rows.Add()
                    dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("Linea").Value = dgvDetalles.RowCount
                End If
                mFichaChange = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Guarda la cabecera (CFra) y vuelve a escribir sus lineas (CDFra) en el orden de la rejilla,
    ''' Linea 1..n, todo en una transaccion. Las lineas sin Concepto no se guardan.
    ''' </summary>
    Private Sub GuardarDatos()
        ' The order is: write the header into the DataSet, send it inside a transaction, find its
        ' CFra_Id, replace all its lines, commit, then refill the list and reload the campaign.
        Dim rowView As DataRowView
        Dim myTrans As MySqlTransaction = Nothing
        Dim cmd As MySqlCommand
        Dim nLinea As Integer

        ' Callers may prompt and call this without checking, because nothing happens when there
        ' are no changes.
        If Not mFichaChange Then Exit Sub

        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Campaña")
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor

            regCFra.Nombre = txtNombre.Text
            regCFra.Doc = txtDoc.Text

            ' A new campaign adds a row through the view. An existing one edits the view row at
            ' the list's current index.
            If mFichaNew Then
                rowView = dsBase.Tables("CFra").DefaultView.AddNew
            Else
                rowView = dsBase.Tables("CFra").DefaultView(dgvList.CurrentCell.RowIndex)
                rowView.BeginEdit()
            End If
            rowView("Nombre") = regCFra.Nombre
            rowView("Doc") = regCFra.Doc
            ' EndEdit commits the pending AddNew row to the table, so Update sends it as an
            ' INSERT.
            rowView.EndEdit()

            If myConn.State = ConnectionState.Closed Then myConn.Open()
            myTrans = myConn.BeginTransaction()
            ' Enlisting the adapter's commands puts the header write in the same commit or
            ' rollback as the line writes.
            daFicha.InsertCommand.Transaction = myTrans
            daFicha.UpdateCommand.Transaction = myTrans
            daFicha.DeleteCommand.Transaction = myTrans
            daFicha.Update(dsBase, "CFra")
            ' La fila nueva no recibe el CFra_Id que le da la base de datos: se lee despues
            If mFichaNew Then
                ' The highest CFra_Id is read inside the same transaction and taken as the new
                ' row's id.
                cmd = New MySqlCommand("SELECT Max(CFra_Id) FROM CFra", myConn, myTrans)
                regCFra.CFra_Id = CLng(cmd.ExecuteScalar())
            Else
                regCFra.CFra_Id = CLng(rowView("CFra_Id"))
            End If
            rowView = Nothing

            ' Lines are replaced, not updated. Deleting them all and inserting the grid rows means
            ' removed rows leave CDFra too.
            cmd = New MySqlCommand("DELETE FROM CDFra WHERE CFra_Id = @CFra_Id", myConn, myTrans)
            cmd.Parameters.AddWithValue("@CFra_Id", regCFra.CFra_Id)
            cmd.ExecuteNonQuery()

            ' The DELETE command is reused. Its parameters are cleared for each row, including the
            ' @CFra_Id added for the DELETE.
            cmd.CommandText = "INSERT INTO CDFra (CFra_Id,Linea,Fam_Id,Prod_Id,Concepto,Unidades,Precio,Dto,Importe,Iva_Id,Doc)"
            cmd.CommandText += " VALUES (@CFra_Id,@Linea,@Fam_Id,@Prod_Id,@Concepto,@Unidades,@Precio,@Dto,@Importe,@Iva_Id,@Doc)"
            nLinea = 0
            ' Only rows with a Concepto are stored, numbered in grid order. For example, filled
            ' rows at positions 1, 2 and 5 are saved as Linea 1, 2 and 3.
            For Each dvr As DataGridViewRow In dgvDetalles.Rows
                If ValString(dvr.Cells("Concepto").Value, 0, "") <> "" Then
                    nLinea += 1
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@CFra_Id", regCFra.CFra_Id)
                    cmd.Parameters.AddWithValue("@Linea", nLinea)
                    cmd.Parameters.AddWithValue("@Fam_Id", CLng(ValCDbl(dvr.Cells("Fam_Id").Value)))
                    cmd.Parameters.AddWithValue("@Prod_Id", CLng(ValCDbl(dvr.Cells("Prod_Id").Value)))
                    cmd.Parameters.AddWithValue("@Concepto", ValString(dvr.Cells("Concepto").Value, 50, ""))
                    cmd.Parameters.AddWithValue("@Unidades", ValCDbl(dvr.Cells("Unidades").Value))
                    cmd.Parameters.AddWithValue("@Precio", ValCDbl(dvr.Cells("Precio").Value))
                    ' CInt rounds to the nearest whole number, half to even, so a discount of 12.5
                    ' is stored as 12.
                    cmd.Parameters.AddWithValue("@Dto", CInt(ValCDbl(dvr.Cells("Dto").Value)))
                    cmd.Parameters.AddWithValue("@Importe", ValCDbl(dvr.Cells("Importe").Value))
                    cmd.Parameters.AddWithValue("@Iva_Id", CLng(ValCDbl(dvr.Cells("Iva_Id").Value)))
                    ' Each stored line gets Doc "T". The letter typed in txtDoc is kept only in
                    ' CFra.Doc.
                    cmd.Parameters.AddWithValue("@Doc", "T")
                    cmd.ExecuteNonQuery()
                End If
            Next
            myTrans.Commit()

            ' Se vuelve a llenar de cero (la fila nueva lleva otro CFra_Id) y se situa en la guardada
            dsBase.Tables("CFra").Clear()
            daFicha.Fill(dsBase, "CFra")
            For Each dvr As DataGridViewRow In dgvList.Rows
                If dvr.Cells("CFra_Id").Value = regCFra.CFra_Id Then dgvList.CurrentCell = dvr.Cells("Nombre")
            Next

            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            ' RejectChanges undoes the edited row, or removes the added one, so the list matches
            ' what the database still holds.
            If Not IsNothing(myTrans) Then myTrans.Rollback()
            dsBase.Tables("CFra").RejectChanges()
            MsgBox(ex.Message)
        End Try

        ' The connection is closed whether the save worked or not.
        If myConn.State = ConnectionState.Open Then myConn.Close()
        ' Se vuelve a leer la campaña, para ver lo que ha quedado guardado
        mAntReg = -1
        MostrarDatos()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Clearing the text boxes raises TextChanged, so the flags are set last. mFichaNew True makes
    ''' the next save insert a new campaign.
    ''' </summary>
    Private Sub BorrarDatos()
        txtNombre.Text = ""
        txtDoc.Text = ""
        regCFra.CFra_Id = 0
        regCFra.Nombre = ""
        regCFra.Doc = ""
        dgvDetalles.Rows.Clear()
        LineasVacias()

        mAntReg = -1
        mFichaChange = False
        mFichaNew = True
    End Sub

    ''' <summary>
    ''' Removes the campaign selected in the list. A campaign being written as new, an empty list or
    ''' a missing current cell make it do nothing.
    ''' </summary>
    Private Sub EliminarDatos()
        Dim cmd As MySqlCommand

        Try
            If mFichaNew Then Exit Sub
            If dsBase.Tables("CFra").DefaultView.Count = 0 Then Exit Sub
            If IsNothing(dgvList.CurrentCell) Then Exit Sub

            If MsgBox("¿Desea Eliminar la Campaña?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' Las lineas antes que la cabecera
            cmd = New MySqlCommand("DELETE FROM CDFra WHERE CFra_Id = @CFra_Id", myConn)
            ' The id comes from the hidden CFra_Id column of the current list row.
            cmd.Parameters.AddWithValue("@CFra_Id", dgvList.Item("CFra_Id", dgvList.CurrentCell.RowIndex).Value)
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            cmd.ExecuteNonQuery()
            myConn.Close()

            ' Delete only marks the view row. The adapter's Update then sends the DELETE for the
            ' header, and Fill refreshes the list by key.
            dsBase.Tables("CFra").DefaultView(dgvList.CurrentCell.RowIndex).Delete()
            daFicha.Update(dsBase, "CFra")
            daFicha.Fill(dsBase, "CFra")

            mFichaChange = False
            mFichaNew = False
            mAntReg = -1
            MostrarDatos()

        Catch ex As Exception
            MsgBox(ex.Message)
            If myConn.State = ConnectionState.Open Then myConn.Close()
            ' After an error the list is refilled from the database and the campaign is shown
            ' again.
            daFicha.Fill(dsBase, "CFra")
            MostrarDatos()
        End Try
    End Sub

#End Region

End Class

' Handles the toolbar over the invoice detail grid. It adds, inserts, clears, removes and reorders
' rows, fills a row from a product or VAT picker dialog, and appends campaign lines read from the
' CFra and CDFra MySQL tables. Rows whose Alb_Id evaluates to nonzero are skipped by the clear,
' delete and product-pick items. The pickers report back through the shared SelectItem flag and
' the regProd, regIva, regIvadef and regCFra records. Whichever branch runs, a final pass
' renumbers LineaFra, defaults Doc to "T" and flags the form as changed.
Imports MySql.Data.MySqlClient

Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The branch is chosen by the clicked item's caption text, so changing an item's text makes
    ''' its click fall through to the final renumbering only.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        Dim ls As String = e.ClickedItem.Text
        Dim pos As Integer

        If ls = "Añadir Fila" Then
            dgvDetalles.Rows.Add()
            ' Keeps the current column but moves to the new last row, so a current cell must
            ' already exist.
            dgvDetalles.CurrentCell = dgvDetalles(dgvDetalles.CurrentCell.ColumnIndex, dgvDetalles.Rows.Count - 1)
        ElseIf ls = "Insertar Fila" Then
            ' With no current cell there is no position to insert at, so the row is appended and
            ' column 0 selected.
            If IsNothing(dgvDetalles.CurrentCell) Then
                dgvDetalles.Rows.Add()
                dgvDetalles.CurrentCell = dgvDetalles(0, dgvDetalles.Rows.Count - 1)
            Else
                pos = dgvDetalles.CurrentRow.Index
                ' Inserting at pos pushes the current row down: with row 3 current, the new empty
                ' row becomes row 3 and the old one row 4, and focus stays on the new row.
                dgvDetalles.Rows.Insert(pos, 1)
                dgvDetalles.CurrentCell = dgvDetalles(dgvDetalles.CurrentCell.ColumnIndex, pos)
            End If
        ElseIf ls = "Borrar Fila" Then
            ' Clearing blanks every cell except LineaFra and Doc, so the row stays in place with
            ' its number and document mark.
            If ValCDbl(dgvDetalles("Alb_Id", dgvDetalles.CurrentRow.Index).Value) = 0 Then
                For Each dv As DataGridViewCell In dgvDetalles.Rows(dgvDetalles.CurrentRow.Index).Cells
                    If dgvDetalles.Columns(dv.ColumnIndex).Name <> "LineaFra" And dgvDetalles.Columns(dv.ColumnIndex).Name <> "Doc" Then
                        dv.Value = ""
                    End If
                Next

                ' Totals are recomputed so the cleared amounts drop out.
                Recalcular()
            End If
        ElseIf ls = "Borrar Todo" Then
            ' Same clearing as above for every unprotected row, with Recalcular run once per
            ' cleared row.
            For Each dvr As DataGridViewRow In dgvDetalles.Rows
                If ValCDbl(dgvDetalles("Alb_Id", dvr.Index).Value) = 0 Then
                    For Each dv As DataGridViewCell In dgvDetalles.Rows(dvr.Index).Cells
                        If dgvDetalles.Columns(dv.ColumnIndex).Name <> "LineaFra" And dgvDetalles.Columns(dv.ColumnIndex).Name <> "Doc" Then
                            dv.Value = ""
                        End If
                    Next

                    Recalcular()
                End If
            Next
        ElseIf ls = "Eliminar Fila" Then
            ' A row is removed only if at least one other row remains, so this item never empties
            ' the grid.
            If ValCDbl(dgvDetalles("Alb_Id", dgvDetalles.CurrentCell.RowIndex).Value) = 0 Then
                If dgvDetalles.Rows.Count > 1 Then
                    dgvDetalles.Rows.Remove(dgvDetalles.CurrentRow)
                    Recalcular()
                End If
            End If
        ElseIf ls = "Mover Arriba" Then
            ' Row 0 cannot move up. Values are swapped cell by cell with the row above instead of
            ' moving row objects, so every column, hidden ids included, travels with the line.
            If dgvDetalles.CurrentRow.Index > 0 Then
                Dim index As Integer = dgvDetalles.CurrentRow.Index
                Dim ncolumn As Integer = dgvDetalles.CurrentCell.ColumnIndex
                Dim val As Object
                For c As Integer = 0 To dgvDetalles.Columns.Count - 1
                    val = dgvDetalles(c, index).Value
                    dgvDetalles(c, index).Value = dgvDetalles(c, index - 1).Value
                    dgvDetalles(c, index - 1).Value = val
                Next
                ' Focus follows the moved line and keeps its column.
                dgvDetalles.CurrentCell = dgvDetalles(ncolumn, index - 1)
            End If
        ElseIf ls = "Mover Abajo" Then
            ' The last row cannot move down. The swap mirrors the one above.
            If dgvDetalles.CurrentRow.Index < dgvDetalles.RowCount - 1 Then
                Dim index As Integer = dgvDetalles.CurrentRow.Index
                Dim ncolumn As Integer = dgvDetalles.CurrentCell.ColumnIndex
                Dim val As Object
                For c As Integer = 0 To dgvDetalles.Columns.Count - 1
                    val = dgvDetalles(c, index).Value
                    dgvDetalles(c, index).Value = dgvDetalles(c, index + 1).Value
                    dgvDetalles(c, index + 1).Value = val
                Next
                dgvDetalles.CurrentCell = dgvDetalles(ncolumn, index + 1)
            End If
        ElseIf ls = "Listado Productos" Then
            ' Rows with a positive Alb_Id cannot be refilled from either picker.
            If ValCDbl(dgvDetalles("Alb_Id", dgvDetalles.CurrentRow.Index).Value) > 0 Then Exit Sub
            ' On the Iva column only the VAT picker opens, and not for rows whose family evaluates
            ' to TEXT. Any other column opens the product picker.
            If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
                If ValString(dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value, 0, "TEXT") <> "TEXT" Then
                    ' The Tag is set before the modal dialog opens, and SelectItem is read after
                    ' it closes to learn whether a choice was made.
                    frmFraFichaIVA.Tag = "Salir"
                    frmFraFichaIVA.ShowDialog()
                    If SelectItem Then
                        pos = dgvDetalles.CurrentRow.Index
                        ' When the invoice's RIva_Id is 3, the default rate in regIvadef replaces
                        ' the picked one.
                        If mregFra.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", pos).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", pos).Value = regIvadef.Iva
                        Else
                            dgvDetalles("Iva_Id", pos).Value = regIva.Iva_Id
                            dgvDetalles("Iva", pos).Value = regIva.Iva
                        End If
                        Recalcular()
                    End If
                End If
            Else
                frmFraFichaProductos.Tag = "Salir"
                frmFraFichaProductos.ShowDialog()
                If SelectItem Then
                    pos = dgvDetalles.CurrentRow.Index
                    ' This value is temporary. The final pass rewrites LineaFra as index + 1.
                    dgvDetalles("LineaFra", pos).Value = pos
                    ' Lines picked by hand are marked "T", unlike campaign lines, which get "F".
                    dgvDetalles("Doc", pos).Value = "T"
                    dgvDetalles("Fam_Id", pos).Value = regProd.Fam_Id
                    dgvDetalles("Fam", pos).Value = regProd.FNombre
                    dgvDetalles("Prod_Id", pos).Value = regProd.Prod_Id
                    dgvDetalles("Codigo", pos).Value = regProd.Codigo
                    dgvDetalles("Concepto", pos).Value = regProd.Nombre

                    ' A TEXT family line gets only its descriptive fields. Quantity, price,
                    ' discount and VAT are left as they were and no recalculation runs.
                    If regProd.FNombre <> "TEXT" Then
                        dgvDetalles("Unidades", pos).Value = regProd.Unidades
                        dgvDetalles("Precio", pos).Value = regProd.Precio
                        dgvDetalles("Dto", pos).Value = regProd.Dto
                        dgvDetalles("Importe", pos).Value = 0
                        If mregFra.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", pos).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", pos).Value = regIvadef.Iva
                        Else
                            dgvDetalles("Iva_Id", pos).Value = regProd.Iva_Id
                            dgvDetalles("Iva", pos).Value = regProd.Iva
                        End If

                        Dim u As Double = ValCDbl(dgvDetalles("Unidades", pos).Value)
                        Dim p As Double = ValCDbl(dgvDetalles("Precio", pos).Value)
                        Dim d As Double = ValCDbl(dgvDetalles("Dto", pos).Value)
                        ' The line amount is units times price, reduced by the discount percent,
                        ' with FormatNum applied at two decimals after each step. For example, 3
                        ' units at 12.5 with a 10% discount gives 37.5 − 3.75 = 33.75.
                        Dim bi As Double = (u * p)
                        bi = FormatNum(bi, 2, True)
                        If d > 0 Then bi -= ((bi * d) / 100)
                        bi = FormatNum(bi, 2, True)
                        dgvDetalles("Importe", pos).Value = bi

                        Recalcular()
                    End If
                    ' The cursor lands on Unidades, for TEXT lines as well, so the quantity can be
                    ' adjusted next.
                    dgvDetalles.CurrentCell = dgvDetalles("Unidades", pos)
                End If
            End If
        ElseIf ls = "Listado de Campañas" Then
            ' Listado selects the list the dialog shows. SelectItem is reset right after use so a
            ' later dialog does not see a stale choice.
            frmFraListados.Listado = "Campañas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False

                Dim ds As New DataSet
                Dim lSql As String
                ' Loads the lines of the campaign in regCFra, ordered by Linea. The inner joins
                ' drop any line lacking a matching product, family or VAT row.
                lSql = "SELECT CDFra.CDFra_Id,CDFra.Doc,CDFra.Pos,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades,CDFra.Precio,CDFra.Dto,CDFra.Importe,CDFra.CFra_Id,Iva.Iva_Id,Iva.Iva"
                lSql += " FROM Iva INNER JOIN"
                lSql += " (CDFra INNER JOIN"
                lSql += " (Productos INNER JOIN Familias"
                lSql += " ON Productos.Fam_Id = Familias.Fam_Id)"
                lSql += " ON CDFra.Prod_Id = Productos.Prod_Id)"
                lSql += " ON Iva.Iva_Id = CDFra.Iva_Id"
                lSql += " WHERE CDFra.CFra_Id=@CFra_Id"
                lSql += " ORDER BY CDFra.Linea"
                Dim da As MySqlDataAdapter
                da = New MySqlDataAdapter(lSql, myConn)
                da.SelectCommand.Parameters.AddWithValue("@CFra_Id", regCFra.CFra_Id)
                da.Fill(ds, "DetCampañas")
                For Each drx As DataRow In ds.Tables("DetCampañas").Rows
                    ' Campaign lines are appended after the existing rows rather than replacing
                    ' them.
                    dgvDetalles.Rows.Add()
                    pos = dgvDetalles.RowCount - 1
                    dgvDetalles("LineaFra", pos).Value = pos + 1
                    dgvDetalles("Doc", pos).Value = "F"
                    dgvDetalles("Fam_Id", pos).Value = drx("Fam_Id")
                    dgvDetalles("Fam", pos).Value = drx("Nombre")
                    dgvDetalles("Prod_Id", pos).Value = drx("Prod_Id")
                    dgvDetalles("Codigo", pos).Value = drx("Codigo")
                    dgvDetalles("Concepto", pos).Value = drx("Concepto")
                    ' As with hand-picked lines, TEXT rows keep only descriptive fields. The
                    ' stored Importe is copied as it is, not recomputed from units, price and
                    ' discount.
                    If drx("Nombre") <> "TEXT" Then
                        dgvDetalles("Unidades", pos).Value = drx("Unidades")
                        dgvDetalles("Precio", pos).Value = drx("Precio")
                        dgvDetalles("Dto", pos).Value = drx("Dto")
                        dgvDetalles("Importe", pos).Value = drx("Importe")
                        If mregFra.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", pos).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", pos).Value = regIvadef.Iva
                        Else
                            dgvDetalles("Iva_Id", pos).Value = drx("Iva_Id")
                            dgvDetalles("Iva", pos).Value = drx("Iva")
                        End If

                        Recalcular()
                    End If
                Next

                ' The table and references are released once the lines are in the grid.
                ds.Tables.Clear()
                ds = Nothing
                da = Nothing
            End If

        ElseIf ls = "Añadir Campañas Activas" Then
            Dim ds As New DataSet
            Dim lSql As String

            ' Every CFra row is read, but only campaigns whose Doc is "F" or "T" contribute lines.
            lSql = "SELECT * FROM CFra"
            Dim da As New MySqlDataAdapter(lSql, myConn)
            da.Fill(ds, "Campañas")
            For Each drx As DataRow In ds.Tables("Campañas").Rows
                If ValString(drx("Doc"), 0, "") = "F" Or ValString(drx("Doc"), 0, "") = "T" Then
                    lSql = "SELECT CDFra.CDFra_Id,CDFra.Doc,CDFra.Pos,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades,CDFra.Precio,CDFra.Dto,CDFra.Importe,CDFra.CFra_Id,Iva.Iva_Id,Iva.Iva"
                    lSql += " FROM Iva INNER JOIN"
                    lSql += " (CDFra INNER JOIN"
                    lSql += " (Productos INNER JOIN Familias"
                    lSql += " ON Productos.Fam_Id = Familias.Fam_Id)"
                    lSql += " ON CDFra.Prod_Id = Productos.Prod_Id)"
                    lSql += " ON Iva.Iva_Id = CDFra.Iva_Id"
                    lSql += " WHERE CDFra.CFra_Id=@CFra_Id"
                    ' Unlike the single-campaign load above, these lines are ordered by CDFra_Id
                    ' rather than Linea.
                    lSql += " ORDER BY CDFra.CDFra_Id"
                    Dim dc As New MySqlDataAdapter(lSql, myConn)
                    dc.SelectCommand.Parameters.AddWithValue("@CFra_Id", drx("CFra_Id"))

                    ' Fill adds rows to an existing table, so the previous campaign's table is
                    ' dropped first. This way the inner loop sees only the current campaign's
                    ' lines and does not append earlier lines again.
                    If Not IsNothing(ds.Tables("DetCampañas")) Then
                        ds.Tables.Remove("DetCampañas")
                    End If
                    dc.Fill(ds, "DetCampañas")
                    ' Each line maps into the grid exactly as in the single-campaign load,
                    ' including the RIva_Id 3 VAT override and the TEXT exception.
                    For Each drx2 As DataRow In ds.Tables("DetCampañas").Rows
                        dgvDetalles.Rows.Add()
                        pos = dgvDetalles.RowCount - 1
                        dgvDetalles("LineaFra", pos).Value = pos + 1
                        dgvDetalles("Doc", pos).Value = "F"
                        dgvDetalles("Fam_Id", pos).Value = drx2("Fam_Id")
                        dgvDetalles("Fam", pos).Value = drx2("Nombre")
                        dgvDetalles("Prod_Id", pos).Value = drx2("Prod_Id")
                        dgvDetalles("Codigo", pos).Value = drx2("Codigo")
                        dgvDetalles("Concepto", pos).Value = drx2("Concepto")
                        If drx2("Nombre") <> "TEXT" Then
                            dgvDetalles("Unidades", pos).Value = drx2("Unidades")
                            dgvDetalles("Precio", pos).Value = drx2("Precio")
                            dgvDetalles("Dto", pos).Value = drx2("Dto")
                            dgvDetalles("Importe", pos).Value = drx2("Importe")
                            If mregFra.RIva_Id = 3 Then
                                dgvDetalles("Iva_Id", pos).Value = regIvadef.Iva_Id
                                dgvDetalles("Iva", pos).Value = regIvadef.Iva
                            Else
                                dgvDetalles("Iva_Id", pos).Value = drx2("Iva_Id")
                                dgvDetalles("Iva", pos).Value = drx2("Iva")
                            End If

                            Recalcular()
                        End If
                    Next
                End If
            Next

            ' The dataset holding both the campaign list and the last detail table is released
            ' here.
            ds.Tables.Clear()
            ds = Nothing
            da = Nothing
        End If

        ' Runs after every branch. It renumbers LineaFra from 1 in display order, which also
        ' corrects numbers carried along by the row swaps, and marks any row with an empty Doc as
        ' "T".
        For Each dvr As DataGridViewRow In dgvDetalles.Rows
            dvr.Cells("LineaFra").Value = dvr.Index + 1
            If ValString(dvr.Cells("Doc").Value, 0, "") = "" Then dvr.Cells("Doc").Value = "T"
        Next

        ' The form is flagged as changed even when a dialog was cancelled or the branch did
        ' nothing. Focus then returns to the grid.
        mFichaChange = True
        dgvDetalles.Focus()

    End Sub


End Class

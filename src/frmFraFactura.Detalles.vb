' Manages the invoice detail grid dgvDetalles: it decides which cells can be edited, adds rows,
' recomputes each line's Importe and calls Recalcular after a line amount changes. Rows whose
' Alb_Id is positive are locked. Text lines (family "TEXT" or blank) keep their numeric cells
' empty. F3 opens a product or IVA selection dialog; the chosen values come back through
' SelectItem and the shared records regProd, regIva and regIvadef. Key filtering for the cell
' editor is attached in EditingControlShowing and detached when the editor loses focus. The
' cell-edit and key-down handlers set mFichaChange to record unsaved changes.
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient


Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form


#Region " Operaciones Detalles "
    ''' <summary>
    ''' Runs before a cell enters edit mode and can cancel the edit. When it does not cancel, it may
    ''' append a row and reformat the value being edited.
    ''' </summary>
    Private Sub dgvDetalles_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvDetalles.CellBeginEdit
        Dim ValAct As Double

        ' A positive Alb_Id means the line was brought in from an albaran, so any edit on it is
        ' cancelled and the user is told to change it there instead.
        If ValCDbl(dgvDetalles("Alb_Id", e.RowIndex).Value) > 0 Then
            MsgBox("La Linea de Detalle pertenece a un Albaran y no se puede Modificar" & vbNewLine & vbNewLine & "Vaya a Albaranes para poder modificarlo.", MsgBoxStyle.OkOnly, "")
            e.Cancel = True
            Exit Sub

        End If


        ' Quantity, price and discount can only be edited on lines with a real family; text lines
        ' and lines with an empty family refuse these edits.
        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Unidades", "Precio", "Dto"
                If dgvDetalles("Fam", e.RowIndex).Value = "TEXT" Or Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" Then
                    e.Cancel = True
                    Exit Sub
                End If
        End Select

        ' Editing the last row always keeps a spare row below it. LineaFra is read after the add,
        ' so it equals the new row's 1-based position: with 3 rows, editing index 2 adds a fourth
        ' row whose LineaFra is 4.
        If e.RowIndex = dgvDetalles.RowCount - 1 Then
            dgvDetalles.Rows.Add()
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("LineaFra").Value = dgvDetalles.RowCount
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("Doc").Value = "T"

        End If

        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Unidades", "Precio", "Dto"
                ' The stored value is reformatted without thousands separators before editing, so
                ' the editor shows 1234.5 as "1234.50" rather than with grouping.
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    ValAct = Convert.ToDouble(dgvDetalles(e.ColumnIndex, e.RowIndex).Value)
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = Format(ValAct, "###0.00")
                End If
        End Select

        mFichaChange = True
    End Sub




    ''' <summary>
    ''' Runs after a cell leaves edit mode. It turns a line with a concept but no usable family into
    ''' a text line, or recomputes the line amount when a numeric cell changed.
    ''' </summary>
    Private Sub dgvDetalles_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetalles.CellEndEdit
        Dim i As Integer
        Dim dto, imp, pre, unid As Double

        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            ' Only a non-blank concept triggers this. Both the "TEXT" and the blank-family cases
            ' take the default family from regFamdef, clear every numeric cell and set Iva_Id to
            ' 1.
            Case "Concepto"
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    If dgvDetalles("Fam", e.RowIndex).Value = "TEXT" Then
                        ' Doc defaults to "T" only when it is still empty, so a type already
                        ' chosen through the Doc cell is kept.
                        If ValString(dgvDetalles("Doc", e.RowIndex).Value, 0, "") = "" Then dgvDetalles("Doc", e.RowIndex).Value = "T"

                        dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                        dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                        dgvDetalles("Unidades", e.RowIndex).Value = ""
                        dgvDetalles("Precio", e.RowIndex).Value = ""
                        dgvDetalles("Dto", e.RowIndex).Value = ""
                        dgvDetalles("Importe", e.RowIndex).Value = ""
                        dgvDetalles("Iva_Id", e.RowIndex).Value = 1
                        dgvDetalles("Iva", e.RowIndex).Value = ""
                    ElseIf Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" Then
                        If ValString(dgvDetalles("Doc", e.RowIndex).Value, 0, "") = "" Then dgvDetalles("Doc", e.RowIndex).Value = "T"

                        ' A blank family also means no product was chosen, so the line gets
                        ' Prod_Id 1 and a fixed text code. The F3 IVA key later checks this
                        ' Prod_Id to skip such lines.
                        dgvDetalles("Prod_Id", e.RowIndex).Value = 1
                        dgvDetalles("Codigo", e.RowIndex).Value = "TXT000000"
                        dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                        dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                        dgvDetalles("Unidades", e.RowIndex).Value = ""
                        dgvDetalles("Precio", e.RowIndex).Value = ""
                        dgvDetalles("Dto", e.RowIndex).Value = ""
                        dgvDetalles("Importe", e.RowIndex).Value = ""
                        dgvDetalles("Iva_Id", e.RowIndex).Value = 1
                        dgvDetalles("Iva", e.RowIndex).Value = ""

                    End If

                End If
            Case "Unidades", "Precio", "Dto"

                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then

                    pre = ValCDbl(dgvDetalles(e.ColumnIndex, e.RowIndex).Value)
                    ' After editing, the value is shown again with thousands grouping and two
                    ' decimals.
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = pre.ToString("#,##0.00")
                End If

                ' The amount is computed for the current row, reading all three inputs even though
                ' only one of them was edited.
                i = dgvDetalles.CurrentRow.Index
                unid = ValCDbl(dgvDetalles("Unidades", i).Value)   'Unidades
                pre = ValCDbl(dgvDetalles("Precio", i).Value)      'Precio
                dto = ValCDbl(dgvDetalles("Dto", i).Value)          'Dto

                ' The gross amount is rounded to 2 decimals first, then a discount percentage is
                ' applied, then it is rounded again. Example: 3 × 12.50 = 37.50; with Dto 10 this
                ' becomes 37.50 − 3.75 = 33.75. A zero or negative Dto leaves the gross amount
                ' unchanged.
                imp = unid * pre
                imp = FormatNum(imp, 2, True)


                If dto > 0 Then
                    imp = imp - (imp * dto / 100)
                End If
                imp = FormatNum(imp, 2, True)
                dgvDetalles("Importe", i).Value = imp

                ' Recalcular runs only after Importe has been stored, so it sees the line's new
                ' amount.
                Recalcular()
        End Select
        mFichaChange = True
    End Sub



    ''' <summary>
    ''' F3 opens a selection dialog that depends on the current column. Delete blanks the current
    ''' cell.
    ''' </summary>
    Private Sub dgvDetalles_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvDetalles.KeyDown
        Dim i As Integer
        Dim dto, imp, pre, unid As Double


        If e.KeyCode = Keys.F3 Then
            ' In the Iva column the IVA dialog opens only for product lines; text lines have
            ' Prod_Id 1 and are skipped.
            If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
                If ValCDbl(dgvDetalles("Prod_Id", dgvDetalles.CurrentRow.Index).Value) > 1 Then
                    ' The dialog gets Tag "Salir". Whether the user picked an item is read
                    ' afterwards from SelectItem.
                    My.Forms.frmFraFichaIVA.Tag = "Salir"
                    My.Forms.frmFraFichaIVA.ShowDialog()
                    If SelectItem = True Then
                        i = dgvDetalles.CurrentRow.Index
                        ' When the invoice's RIva_Id is 3, the default IVA from regIvadef is
                        ' written instead of the one picked in the dialog.
                        If mregFra.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", i).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", i).Value = regIvadef.Iva
                        Else
                            dgvDetalles("Iva_Id", i).Value = regIva.Iva_Id
                            dgvDetalles("Iva", i).Value = regIva.Iva
                        End If

                        Recalcular()

                    End If
                End If
            Else
                ' In any other column F3 opens the product selector and fills the whole current
                ' row from regProd.
                My.Forms.frmFraFichaProductos.Tag = "Salir"
                My.Forms.frmFraFichaProductos.ShowDialog()
                If SelectItem = True Then
                    i = dgvDetalles.CurrentRow.Index
                    ' The line number is reset from the row index, so row index 4 gets LineaFra 5.
                    dgvDetalles("LineaFra", i).Value = i + 1      'LineaFra'
                    dgvDetalles("Doc", i).Value = "T"          'Doc

                    dgvDetalles("Fam_Id", i).Value = regProd.Fam_Id       'Fam_Id'
                    dgvDetalles("Fam", i).Value = regProd.FNombre       'Fam'
                    dgvDetalles("Prod_Id", i).Value = regProd.Prod_Id      'Prod_Id'
                    dgvDetalles("Codigo", i).Value = regProd.Codigo       'Codigo'
                    dgvDetalles("Concepto", i).Value = regProd.Nombre      'Concepto'
                    ' Products of the "TEXT" family copy only their code, family and concept.
                    ' Their numeric cells and IVA are not filled in.
                    If regProd.FNombre <> "TEXT" Then
                        dgvDetalles("Unidades", i).Value = regProd.Unidades      'Unidades
                        dgvDetalles("Precio", i).Value = regProd.Precio        'Precio
                        dgvDetalles("Dto", i).Value = regProd.Dto            'Dto
                        ' Importe is first set to 0 and then recomputed below with the same
                        ' rounding and discount steps used in CellEndEdit.
                        dgvDetalles("Importe", i).Value = 0           'Importe

                        If mregFra.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", i).Value = regIvadef.Iva_Id      'Iva_Id'
                            dgvDetalles("Iva", i).Value = regIvadef.Iva       'Iva'
                        Else
                            dgvDetalles("Iva_Id", i).Value = regProd.Iva_Id      'Iva_Id'
                            dgvDetalles("Iva", i).Value = regProd.Iva       'Iva'
                        End If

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
                        Recalcular()


                    End If
                    ' The cursor moves to Unidades so the quantity can be typed straight after
                    ' choosing a product.
                    dgvDetalles.CurrentCell = dgvDetalles("Unidades", i)
                End If

            End If
        End If
        ' The cell is blanked directly, without going through CellEndEdit, so no amount is
        ' recomputed here.
        If e.KeyCode = Keys.Delete Then
            dgvDetalles.CurrentCell.Value = ""
        End If
        ' The form is marked changed on every key-down, including keys that change nothing.
        mFichaChange = True

    End Sub


    ''' <summary>
    ''' Keeps the editing control in currentEditor and attaches the key filter. The Leave handler
    ''' removes it again, so each edit session has exactly one pair of handlers on the reused
    ''' editor.
    ''' </summary>
    Private Sub dgvDetalles_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvDetalles.EditingControlShowing
        ' Referencia para TextBox de edición
        currentEditor = e.Control

        ' Añadir manejadores de evento
        AddHandler currentEditor.KeyPress, AddressOf currentEditor_KeyPress
        AddHandler currentEditor.Leave, AddressOf EliminarHandlers
    End Sub


    ''' <summary>
    ''' Filters each typed character according to the column being edited. Backspace is always let
    ''' through.
    ''' </summary>
    Private Sub currentEditor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim tb As TextBox
        Dim strcar As String
        Dim p As Integer

        tb = sender
        If e.KeyChar = Convert.ToChar(Keys.Back) Then

        Else

            Select Case dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name
                ' Doc accepts A, F or T (stored in upper case) only on "TEXT" family lines; on
                ' other lines any accepted letter becomes "T". Every keystroke is consumed and the
                ' edit ends at once, so the cell holds a single character.
                Case "Doc"
                    strcar = "AaFfTt"
                    If strcar.IndexOf(e.KeyChar) >= 0 Then
                        If dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value = "TEXT" Then
                            currentEditor.Text = e.KeyChar.ToString.ToUpper
                        Else
                            currentEditor.Text = "T"
                        End If

                    End If
                    e.Handled = True
                    dgvDetalles.EndEdit()
                Case "Concepto"
                    ' Concepto stops taking characters at 50, even when text is selected for
                    ' replacement.
                    If currentEditor.Text.Length >= 50 Then
                        e.Handled = True
                    End If
                Case "Unidades", "Precio", "Dto", "Importe"
                    ' Convertir se pulsa el espacio a 0
                    If e.KeyChar = Convert.ToChar(Keys.Space) Then
                        If tb.Text.StartsWith("0") Then
                            tb.Text = ""
                        Else
                            tb.Text = "0"
                        End If
                        e.Handled = True
                        Exit Sub
                    End If
                    'Validar formato número
                    If dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name = "Unidades" Or dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name = "Precio" Then
                        ' A minus sign is accepted only in Unidades and Precio. Dto and Importe
                        ' take digits and separators only, and any other character is dropped.
                        strcar = "-1234567890.,"
                    Else
                        strcar = "1234567890.,"
                    End If

                    If Not strcar.Contains(e.KeyChar) Then
                        ' Anular el evento
                        e.Handled = True
                        Exit Sub
                    End If

                    Select Case e.KeyChar
                        ' A point or comma is always entered as a comma. If a comma is already
                        ' present the key is dropped and the caret jumps just after it: in "12,5"
                        ' the caret moves to position 3.
                        Case ","c, "."c
                            If CStr(e.KeyChar) = "," Or CStr(e.KeyChar) = "." Then
                                ' Sólo una coma o punto por control
                                e.KeyChar = ","

                                ' Si ya está presente, no propagar la pulsación
                                p = tb.Text.IndexOf(e.KeyChar)
                                If p >= 0 Then
                                    tb.SelectionLength = 0
                                    tb.SelectionStart = p + 1
                                    e.Handled = True
                                End If
                            End If
                        Case "-"c
                            ' Alternar signo
                            If CStr(e.KeyChar) = "-" Then
                                If tb.Text.StartsWith("-") Then
                                    tb.Text = tb.Text.Substring(1)
                                Else
                                    tb.Text = "-" & tb.Text
                                End If

                                ' Situar cursor al final
                                tb.SelectionStart = tb.TextLength
                                e.Handled = True
                            End If
                        Case Else
                            ' No se puede escribir un dígito antes del signo
                            If tb.SelectionLength = 0 Then
                                If tb.Text.StartsWith("-") Then
                                    If tb.SelectionStart = 0 Then
                                        tb.SelectionStart = tb.TextLength
                                        e.Handled = True
                                    End If
                                End If
                            End If
                    End Select

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Detaches both handlers from the control that lost focus, using sender, so that the next
    ''' EditingControlShowing can attach them again.
    ''' </summary>
    Private Sub EliminarHandlers(ByVal sender As Object, ByVal e As EventArgs)
        ' Eliminar manejadores de evento para prevenir
        ' ciertos efectos indeseados cuando la celda ya
        ' no esté en edición

        RemoveHandler CType(sender, Control).KeyPress, AddressOf currentEditor_KeyPress
        RemoveHandler CType(sender, Control).Leave, AddressOf EliminarHandlers
    End Sub


#End Region    'Operaciones Detalles

End Class

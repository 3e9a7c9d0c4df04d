' Handles the two toolbars and the bank-account button of the remittance form. It also holds the
' helpers that build identifiers and timestamps for the remittance. Receipts flow from the
' "Recibos" table in dsBase, shown in dgvRecibos, into dtRec, the remittance's own receipt list
' shown in dgvRecRem. CalcularImporteRemesa is called after each change to dtRec so the totals
' follow it. The active remittance lives in mregRem, and a Rem_Id of 0 means none is loaded.
' strMensaje is a shared text buffer used both for prompts and for messages shown after XML
' generation.
Imports MySql.Data.MySqlClient
Imports System.Xml
Imports ES.facturae
Imports ES.facturae.v3_2

Partial Public Class frmFraRemesas
    Inherits System.Windows.Forms.Form


    Private Sub ToolStrip1_ItemClicked(
                  sender As System.Object,
                  e As System.Windows.Forms.ToolStripItemClickedEventArgs
                  ) Handles ToolStrip1.ItemClicked

        Dim drDBRec As DataRow

        ' Commits any cell still being typed, such as a Sel checkbox, so the commands below read
        ' the new value. The grid's row index is used directly as the Recibos table row index, so
        ' this relies on the grid listing rows in table order.
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
            dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentCell.RowIndex).EndEdit()
        End If

        ' Si se ha hecho click en el elemento del menu Borrar Fila Activo
        Select Case e.ClickedItem.Text
            Case "Borrar Fila"
                ' Removes by the dgvRecRem row position, so it assumes that grid shows dtRec rows
                ' in the same order.
                If Not IsNothing(dgvRecRem.CurrentRow) Then
                    dtRec.Rows.RemoveAt(dgvRecRem.CurrentRow.Index)
                    dtRec.AcceptChanges()
                    CalcularImporteRemesa()
                End If
            Case "Borrar Todo"
                dtRec.Rows.Clear()
                CalcularImporteRemesa()
            Case "Mover Recibo Activo a Remesa"
                Try
                    If Not IsNothing(dgvRecibos.CurrentRow) Then
                        ' A Rem_Id above zero means the receipt already belongs to a remittance,
                        ' so it is refused and nothing is imported.
                        If ValCDbl(dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentRow.Index)("Rem_Id")) > 0 Then
                            strMensaje = dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentRow.Index)("Numero")
                            strMensaje = "El Recibo " & strMensaje & " ya ha sido Remesado y no se puede incluir en otra Remesa" & vbCrLf & vbCrLf
                            strMensaje &= "Puede Duplicar el Recibo si necesita volver a remesarlo"
                            MsgBox(strMensaje)
                            Exit Sub
                        End If
                        ' ImportRow copies the Recibos row, with its values, into dtRec. The
                        ' source table keeps its row.
                        dtRec.ImportRow(dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentRow.Index))
                        CalcularImporteRemesa()
                    End If
                Catch ex As Exception

                End Try

            Case "Mover Recibos Sel a Remesa"
                For Each drDBRec In dsBase.Tables("Recibos").Rows
                    ' Only rows whose Sel column is True are considered. The rest of the table is
                    ' skipped.
                    If drDBRec("Sel") = True Then
                        Try
                            If ValCDbl(drDBRec("Rem_Id")) > 0 Then
                                strMensaje = "El Recibo " & drDBRec("Numero") & " ya ha sido Remesado y no se puede incluir en otra Remesa" & vbCrLf & vbCrLf
                                strMensaje &= "Puede Duplicar el Recibo si necesita volver a remesarlo"
                                MsgBox(strMensaje)
                                ' Leaving the loop here keeps the receipts imported before this
                                ' one in dtRec; the totals below are recalculated for them.
                                Exit For
                            End If
                            dtRec.ImportRow(drDBRec)
                        Catch ex As Exception

                        End Try
                    End If
                Next
                ' Runs after the loop, whether it finished or stopped at an already remitted
                ' receipt.
                CalcularImporteRemesa()

            Case "Guardar"
                Me.Cursor = Cursors.WaitCursor
                ' Pushes every pending change in the Recibos table through daRec, including edits
                ' committed at the top of this handler. DoEvents lets the form repaint before the
                ' cursor is restored.
                daRec.Update(dsBase, "Recibos")
                Application.DoEvents()
                Me.Cursor = Cursors.Default
        End Select

    End Sub

    Private Sub ToolStrip2_ItemClicked(
                  sender As System.Object,
                  e As System.Windows.Forms.ToolStripItemClickedEventArgs
                  ) Handles ToolStrip2.ItemClicked


        ' Si se ha hecho click en el elemento del menu Nuevo
        ' Borramos los datos
        Select Case e.ClickedItem.Text
            Case "Nuevo"
                Me.Cursor = Cursors.WaitCursor
                BorrarDatos()
                Me.Cursor = Cursors.Default
            ' Empties the remittance header and its receipt list without calling BorrarDatos.
            ' CtaBanco_Id and the bank labels are not touched, so the chosen account carries over
            ' to the next remittance.
            Case "NuevoDat"
                Me.Cursor = Cursors.WaitCursor
                mregRem.Rem_Id = 0
                mregRem.Nemo = ""
                mregRem.IdentificadorRemesa = ""
                mregRem.fecha = "0:00:00"
                mregRem.Vto = "0:00:00"
                mregRem.NumRec = 0
                mregRem.Importe = 0
                txtRemNombre.Text = ""
                txtRemFechaCreacion.Text = ""
                dtRec.Clear()
                lblRemNumRecibos.Text = ""
                lblRemImporte.Text = ""
                Me.Cursor = Cursors.Default
            Case "Duplicar"

                ' Rem_Id 0 means no remittance is loaded. Duplicar, both Eliminar options and the
                ' XML export all need one and stop here otherwise.
                If mregRem.Rem_Id = 0 Then
                    MsgBox("No hay Remesa Activa")
                    Exit Sub
                End If
                If MsgBox("¿Desea Duplicar la Remesa Activa?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    frmFraMensaje.lblMensaje.Text = "Duplicar la Remesa Activa"
                    frmFraMensaje.Show()
                    DuplicarRemesa(mregRem.Rem_Id)
                    Application.DoEvents()
                    frmFraMensaje.Close()
                    Me.Cursor = Cursors.Default
                End If
            Case "Guardar"
                ' Si se ha hecho click en el elemento del menu Guardar
                If MsgBox("¿Desea Guardar los Datos?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    frmFraMensaje.lblMensaje.Text = "Guardando la Remesa"
                    frmFraMensaje.Show()
                    ' Totals are recalculated first so the saved header matches the receipts
                    ' currently in dtRec.
                    CalcularImporteRemesa()
                    GuardarDatos()
                    Application.DoEvents()
                    frmFraMensaje.Close()
                    Me.Cursor = Cursors.Default
                End If
            Case "Eliminar"
                If mregRem.Rem_Id = 0 Then
                    MsgBox("No hay Remesa Activa")
                    Exit Sub
                End If
                strMensaje = "¿Desea Eliminar la Remesa Activa?" & vbCrLf & vbCrLf
                strMensaje &= "No se eliminaran los Recibos de la Remesa"
                If MsgBox(strMensaje, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    frmFraMensaje.lblMensaje.Text = "Eliminando la Remesa Activa"
                    frmFraMensaje.Show()
                    ' The False flag pairs with the prompt saying the receipts are kept. The
                    ' "Eliminar Remesa con Recibos" branch passes True instead. BorrarDatos then
                    ' clears the form, because the remittance no longer exists.
                    EliminarDatos(mregRem.Rem_Id, False)
                    BorrarDatos()
                    Application.DoEvents()
                    frmFraMensaje.Close()
                    Me.Cursor = Cursors.Default
                End If
            Case "Eliminar Remesa con Recibos"
                If mregRem.Rem_Id = 0 Then
                    MsgBox("No hay Remesa Activa")
                    Exit Sub
                End If
                strMensaje = "¿Desea Eliminar la Remesa Activa?" & vbCrLf & vbCrLf
                strMensaje &= "Tambien se eliminaran los Recibos de la Remesa"
                If MsgBox(strMensaje, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    frmFraMensaje.lblMensaje.Text = "Eliminando la Remesa Activa y sus Recibos"
                    frmFraMensaje.Show()
                    EliminarDatos(mregRem.Rem_Id, True)
                    BorrarDatos()
                    Application.DoEvents()
                    frmFraMensaje.Close()
                    Me.Cursor = Cursors.Default
                End If
            Case "Generar Remesa en Archivo XML"
                If mregRem.Rem_Id = 0 Then
                    MsgBox("No hay Remesa Activa")
                    Exit Sub
                End If
                strMensaje = "¿Desea Generar la Remesa en Archivo XML para su remision a la Entidad Bancaria?" & vbCrLf & vbCrLf
                strMensaje &= "El Archivo tendrá el mismo nombre que el nombre de la Remesa"
                If MsgBox(strMensaje, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                    ' Cleared after the prompt so that only text left in strMensaje during the
                    ' generation step is shown at the end.
                    strMensaje = ""
                    Me.Cursor = Cursors.WaitCursor
                    frmFraMensaje.lblMensaje.Text = "Generando el Archivo XML de la Remesa"
                    frmFraMensaje.Show()
                    CalcularImporteRemesa()
                    GenerarSEPA1()
                    Application.DoEvents()
                    frmFraMensaje.Close()
                    Me.Cursor = Cursors.Default
                    If strMensaje <> "" Then
                        MsgBox(strMensaje)
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Opens the shared list dialog in account mode, modally. The dialog reports back through
    ''' SelectItem and regCtaBanco.
    ''' </summary>
    Private Sub btnListCtaBanco_Click(
                  sender As Object,
                  e As System.EventArgs
                  ) Handles btnListCtaBanco.Click

        frmFraListados.Listado = "CtaBanco"
        frmFraListados.ShowDialog()

        If SelectItem Then
            ' Copies the chosen account into the form and links it to the remittance through
            ' CtaBanco_Id.
            mregCtaBanco = regCtaBanco
            mregRem.CtaBanco_Id = regCtaBanco.CtaBanco_Id
            lblRemBanco.Text = mregCtaBanco.Banco
            lblRemBIC.Text = mregCtaBanco.BIC
            lblRemIBAN.Text = mregCtaBanco.IBAN
            lblRemSufijo.Text = mregCtaBanco.SufijoRecibos
            ' Reset so that a later dialog closed without a choice is not read as a selection.
            SelectItem = False
        End If

    End Sub

    ''' <summary>
    ''' Produces a year-month-day timestamp, then a literal T, then 24-hour time.
    ''' </summary>
    Private Function CreateDateTime(
                     ByVal fecha As Date
                     ) As String

        Dim sFecha As String = ""

        sFecha = Format(fecha, "yyyy-MM-dd%THH:mm:ss")

        Return sFecha

    End Function

    ''' <summary>
    ''' Builds the creditor identifier as "ES" + two check digits + a three-digit suffix + the NIF.
    ''' The check digits come from mod 97 over the NIF followed by "ES00", with letters turned into
    ''' numbers.
    ''' </summary>
    Friend Function IdentificadorAcreedorPresentadorSpain(
                     ByVal sufijo As String,
                     ByVal nif As String
                     ) As String

        Dim IdentificadorAcreedorPresentador As String = ""
        Dim mNifES As String
        Dim mChar As String
        Dim mS As String
        Dim variation As Integer
        ' Pads the suffix to three characters. For example, "1" becomes "001".
        sufijo = sufijo.PadLeft(3, "0")
        ' Appending "ES00" puts the country code and placeholder check digits at the end of the
        ' digit string for the mod 97 calculation.
        mNifES = nif & "ES00"
        mS = ""
        ' Letters are expanded to two digits (A=10 … Z=35) and digits are kept. For NIF "12", the
        ' text "12ES00" becomes "12142800".
        For variation = 1 To Len(mNifES)
            If Not IsNumeric(Mid(mNifES, variation, 1)) Then
                mS = mS & Letra_to_numero(Mid(mNifES, variation, 1))
            Else
                mS = mS & (Mid(mNifES, variation, 1))
            End If
        Next

        ' Mod97 returns 0–96, so the result is between 2 and 98. For "12142800" the remainder is
        ' 49, giving 98−49=49. With suffix "1" the final identifier is "ES4900112".
        variation = 98 - Mod97(mS)
        ' Pads a single-digit result such as 2 to "02", so the check part is always two
        ' characters.
        mChar = variation.ToString.PadLeft(2, "0")

        IdentificadorAcreedorPresentador = "ES" & mChar & sufijo & nif

        Return IdentificadorAcreedorPresentador

    End Function

    ''' <summary>
    ''' Concatenates the prefix (default "REME"), the creditor NIF, a 14-digit year-to-second stamp
    ''' and a fixed "ES00" ending.
    ''' </summary>
    Private Function IdentificadorRemesa(
                     ByVal prefijo As String,
                     ByVal nifAcreed As String,
                     ByVal fecha As Date
                     ) As String

        If prefijo = "" Then
            prefijo = "REME"
        End If

        Dim mFecha As String = ""

        mFecha = Format(fecha, "yyyyMMddHHmmss")

        Return prefijo & nifAcreed & mFecha & "ES00"

    End Function

    ''' <summary>
    ''' Short label for the remittance: the prefix (default "REME") followed by the date, a hyphen
    ''' and the time, for example "REME" + 8 date digits + "-" + 6 time digits.
    ''' </summary>
    Private Function IdentificadorRemesaNemo(
             ByVal prefijo As String,
             ByVal fecha As Date
             ) As String

        If prefijo = "" Then
            prefijo = "REME"
        End If

        Dim mFecha As String = ""

        mFecha = Format(fecha, "yyyyMMdd%-HHmmss")

        Return prefijo & mFecha

    End Function

    ''' <summary>
    ''' The parameter has no type and so is taken as Object. Any character outside A–Z returns an
    ''' empty string, so such characters vanish from the digit string instead of raising an error.
    ''' </summary>
    Private Function Letra_to_numero(
                     ByVal letra
                     ) As String

        Dim number As String = ""
        Select Case UCase(letra)
            Case "A"
                number = 10
            Case "B"
                number = 11
            Case "C"
                number = 12
            Case "D"
                number = 13
            Case "E"
                number = 14
            Case "F"
                number = 15
            Case "G"
                number = 16
            Case "H"
                number = 17
            Case "I"
                number = 18
            Case "J"
                number = 19
            Case "K"
                number = 20
            Case "L"
                number = 21
            Case "M"
                number = 22
            Case "N"
                number = 23
            Case "O"
                number = 24
            Case "P"
                number = 25
            Case "Q"
                number = 26
            Case "R"
                number = 27
            Case "S"
                number = 28
            Case "T"
                number = 29
            Case "U"
                number = 30
            Case "V"
                number = 31
            Case "W"
                number = 32
            Case "X"
                number = 33
            Case "Y"
                number = 34
            Case "Z"
                number = 35
        End Select
        Return number

    End Function

    ''' <summary>
    ''' Computes the remainder digit by digit, so a digit string of any length works without
    ''' building a huge number. The running remainder stays below 97, so 10×96+9=969 fits easily in
    ''' Integer.
    ''' </summary>
    Private Function Mod97(
                      ByVal vIban As String
                      ) As Integer

        Dim mB As Integer
        Dim residuo As Integer = 0

        For n = 1 To Len(vIban)
            ' CInt fails on any non-digit character. Callers must pass only digits, as
            ' IdentificadorAcreedorPresentadorSpain does after converting letters.
            mB = CInt(Mid(vIban, n, 1))
            residuo = (10 * residuo + (mB)) Mod 97
        Next

        Return residuo

    End Function

End Class

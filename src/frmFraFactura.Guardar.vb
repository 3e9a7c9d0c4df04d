' Prepares the invoice form for a new invoice and writes the edited invoice to MySQL.
' NuevaFacturaDat proposes the next number and the latest stored date. It also clears the ids of
' the form's invoice record and detail rows, so the next GuardarFactura call takes its insert
' branch. GuardarFactura checks the number, client, payment method and date order. Then, inside
' one transaction on the shared myConn, it writes the Facturas header, reuses, adds or deletes
' Detalles rows to match the lines grid, and rebuilds or renumbers the Recibos rows from the
' due-dates grid. Both methods open myConn when it is closed and close it before returning.
Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

#Region "Funciones y Procedimientos Generales"

    ''' <summary>
    ''' Without a selected client it hands over to NuevaFactura. Otherwise it keeps the client and
    ''' the grid lines but clears their Alb_Id and Fra_Id, so the same lines can be saved as a new
    ''' invoice.
    ''' </summary>
    Private Sub NuevaFacturaDat()
        Dim myCommand As MySqlCommand
        Dim mFecha As Date
        Dim mNumero As Long
        Dim mSql As String
        Dim myEx As System.Exception
        Dim DgvRow As DataGridViewRow

        Dim mTexto As String

        If mregCli.Cl_Id = Nothing Then
            NuevaFactura()
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Try
            ' The proposed number is the highest stored number plus one, and the proposed date is
            ' the latest stored date, so a new invoice follows the last one in both number and
            ' date order, which GuardarFactura later enforces.
            mSql = "SELECT Max(Numero) AS MaxNumero FROM Facturas"
            myCommand = New MySqlCommand(mSql, myConn)
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            mNumero = myCommand.ExecuteScalar
            myCommand.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
            mTexto = myCommand.ExecuteScalar
            mFecha = ValCDate(mTexto, "E", dateEjer)
            mNumero = mNumero + 1
        Catch myEx
            mNumero = 1
            mFecha = dateEjer
        End Try
        If myConn.State = ConnectionState.Open Then myConn.Close()
        ' Five digits with leading zeros: a stored maximum of 41 shows as 00042. GuardarFactura
        ' reads the text back through ValCDbl.
        txtNumFra.Text = Format(mNumero, "00000")
        txtFechaFra.Text = mFecha
        ' With no id, GuardarFactura inserts a new header instead of updating one, and its catch
        ' treats the old number as 0.
        mregFra.Fra_Id = Nothing
        mregFra.numero = Nothing
        ' Lines lose their links to delivery notes and to any earlier invoice, and each is marked
        ' with Doc "T".
        For Each DgvRow In dgvDetalles.Rows
            DgvRow.Cells("Alb_Id").Value = DBNull.Value
            DgvRow.Cells("Fra_Id").Value = DBNull.Value
            DgvRow.Cells("Doc").Value = "T"
        Next
        dgvAlbaranes.Rows.Clear()

        ' Marks the form as having unsaved changes. The checked due-dates box makes the next save
        ' write receipts for this invoice.
        mFichaChange = True
        mNumFraChange = False
        chkVtos.Checked = True
        TabControl1.SelectedIndex = 0
        txtNumFra.SelectionLength = txtNumFra.TextLength
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Every early exit (the validation messages, the demo Exit Sub and each GoTo salir) happens
    ''' before the first adapter Update, so an abandoned save writes nothing. Any exception after
    ''' the transaction starts rolls back the header, lines and receipts together.
    ''' </summary>
    Private Sub GuardarFactura()
        Dim mFecha_Ant As Date
        Dim mFecha_Post As Date
        Dim mNumero_New As Long
        Dim mNumero_Old As Long

        Dim myAdp As MySqlDataAdapter
        Dim myAdpDet As MySqlDataAdapter
        Dim myAdpRec As MySqlDataAdapter
        Dim myCBd As MySqlCommandBuilder
        Dim myCBdDet As MySqlCommandBuilder
        Dim myCBdRec As MySqlCommandBuilder
        Dim mSql As String
        Dim myDS As DataSet
        Dim myDR As DataRow
        Dim myTrans As MySqlTransaction
        Dim mwCount As Integer
        Dim myCommand As MySqlCommand

        Dim wRows As Integer
        Dim wRowsR As Integer
        Dim i As Integer
        Dim j As Integer

        Dim mEx As System.Exception

        Dim mEx1 As Exception
        Dim mEx2 As Exception
        Dim mEx3 As Exception
        Dim mEx5 As Exception

        ' For a new invoice the stored number counts as 0, so any typed number differs from it.
        mNumero_New = ValCDbl(txtNumFra.Text)
        mNumero_Old = ValCDbl(mregFra.numero)

        ' Bounds are inclusive: 1 and 10000 pass, while 0 and 10001 are refused.
        If mNumero_New < 1 Or mNumero_New > 10000 Then
            MsgBox("Número de factura no válido." & vbNewLine & "El Número debe estar entre 1 y 10.000")
            Exit Sub
        End If

        If mregCli.Cl_Id = Nothing Then
            MsgBox("No hay Cliente seleccionado.")
            Exit Sub
        Else
            If mregFra.FP_Id = Nothing Then
                MsgBox("No hay Forma de Pago seleccionada.")
                Exit Sub
            End If
        End If

        ' When RIva_Id is 3, every line with a nonzero Iva_Id is set to the default regIvadef.
        ' Recalcular then runs before tBase, tIva, tRet, tImpRet and tImporte are copied into the
        ' record below. Lines with Iva_Id 0 get the same default when they are written.
        If mregFra.RIva_Id = 3 Then
            For i = 0 To dgvDetalles.RowCount - 1
                If ValCDbl(dgvDetalles.Item("Iva_Id", i).Value) > 0 Then
                    dgvDetalles.Item("Iva_Id", i).Value = regIvadef.Iva_Id
                    dgvDetalles.Item("Iva", i).Value = regIvadef.Iva
                End If
            Next i
            Recalcular()
        End If

        Try
            myDS = New DataSet

            ' Every read and write below runs on this connection, and each command, including
            ' those made by the command builders, is given myTrans so they all belong to one
            ' transaction.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            myTrans = myConn.BeginTransaction

            '   Si es version Demo contamos las facturas para evitar pase de 5
            If gProgramaDemo Then
                ' In demo mode at most 5 invoices may exist. With 5 or more stored, the count
                ' exceeds 4 and the save stops before anything is written, even when an existing
                ' invoice is being edited. A failing count is ignored and the save goes on.
                Try
                    mSql = "SELECT COUNT(Fra_Id) FROM Facturas"
                    myCommand = New MySqlCommand(mSql, myConn)
                    myCommand.Transaction = myTrans
                    mwCount = CLng(myCommand.ExecuteScalar)
                    myCommand.Dispose()
                    If mwCount > 4 Then
                        If myConn.State = ConnectionState.Open Then myConn.Close()
                        myDS.Dispose()
                        mSql = "Este es un Programa Demostración." & vbCrLf & vbCrLf
                        mSql = mSql & "Está limitado a poder Grabar solo 5 Facturas."
                        MsgBox(mSql)
                        Exit Sub
                    End If
                Catch mEx1
                End Try
            End If

            ' 26-07-2008
            mFecha_Ant = DateSerial(AñoEjer, 1, 1)
            ' These year bounds are fallbacks. When no invoice has a higher (or lower) number, the
            ' Min (or Max) is NULL. Its conversion to Date throws inside the empty Catch, so the
            ' bound stays 31 December (or 1 January) of AñoEjer.
            mFecha_Post = DateSerial(AñoEjer, 12, 31)

            mregFra.fecha = ValCDate(txtFechaFra.Text, "E", dateEjer)
            ' The typed date must lie between the latest date among lower-numbered invoices and
            ' the earliest date among higher-numbered ones, both inclusive. Example: invoice 10 is
            ' dated 15/03 and invoice 12 is dated 20/03. Saving number 11 with 18/03 passes, 21/03
            ' fails here, and 14/03 fails the second check. The strict inequalities keep the
            ' invoice's own stored row out of both queries.
            mSql = "SELECT Min(Fecha) AS MaxFecha FROM Facturas WHERE Numero > " & mNumero_New.ToString
            myCommand = New MySqlCommand(mSql, myConn)
            myCommand.Transaction = myTrans
            Try
                mFecha_Post = myCommand.ExecuteScalar
            Catch mEx2
            End Try
            If mregFra.fecha > mFecha_Post Then
                MsgBox("Error : La fecha es posterior a la fecha de la siguiente Factura.")
                GoTo salir
            End If
            myCommand.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas WHERE Numero < " & mNumero_New.ToString
            Try
                mFecha_Ant = myCommand.ExecuteScalar
            Catch mEx3
            End Try
            myCommand.Dispose()

            '               06/09/2007   Cambio el numero de Factura y no dejo Guardar

            If mregFra.fecha < mFecha_Ant Then
                MsgBox("Error : La fecha es anterior a la fecha de la Factura anterior.")
                GoTo salir
            End If

            ' Counts invoices already holding the new number, which is used below to refuse a
            ' duplicate on insert or renumbering. When the number is unchanged, the count includes
            ' the invoice itself and is not consulted.
            mSql = "SELECT count(Fra_Id) FROM Facturas WHERE Numero = " & mNumero_New.ToString
            myCommand = New MySqlCommand(mSql, myConn)
            myCommand.Transaction = myTrans
            mwCount = CLng(myCommand.ExecuteScalar)
            myCommand.Dispose()

            '       06/09/2007   Cambio el numero de Factura y comprueba que no exita

            mregFra.numero = mNumero_New
            ' The record is completed from the form totals before any row is built, and every
            ' branch below copies its fields from it.
            mregFra.Cl_Id = mregCli.Cl_Id
            mregFra.base = tBase 'tBase 04/06/08
            mregFra.CuotaIVA = tIva 'tIva 04/06/08
            mregFra.Ret = tRet '04/06/08
            mregFra.ImpRet = tImpRet '04/06/08
            mregFra.Importe = tImporte

            mregFra.ObservFra = ValString(txtObservFacturaInt.Text, 255, "")
            mregFra.ObservFraImpr = ValString(txtObservFacturaImp.Text, 255, "")

            ' Loads the stored header by id. FillSchema gives the table its columns before Fill,
            ' so NewRow in the insert branch has every column. The builder derives its insert,
            ' update and delete statements from this select, and each statement is bound to the
            ' transaction.
            mSql = "SELECT * FROM Facturas WHERE Fra_Id = " & mregFra.Fra_Id.ToString
            myAdp = New MySqlDataAdapter(mSql, myConn)
            myAdp.SelectCommand.Transaction = myTrans
            myCBd = New MySqlCommandBuilder(myAdp)
            myAdp.UpdateCommand = myCBd.GetUpdateCommand
            myAdp.InsertCommand = myCBd.GetInsertCommand
            myAdp.DeleteCommand = myCBd.GetDeleteCommand
            myAdp.UpdateCommand.Transaction = myTrans
            myAdp.InsertCommand.Transaction = myTrans
            myAdp.DeleteCommand.Transaction = myTrans

            myAdp.FillSchema(myDS, SchemaType.Source, "Facturas")
            myAdp.Fill(myDS, "Facturas")

            ' Inserts only when no invoice has this number. Sel, Impr and Conta start False; both
            ' update branches leave them as stored.
            If mregFra.Fra_Id = Nothing Then
                If mwCount > 0 Then
                    MsgBox("No se pueden Grabar los datos." & vbNewLine & vbNewLine & _
                    "Ya existe una Factura con ese Numero.")
                    GoTo salir
                End If
                myDR = myDS.Tables("Facturas").NewRow
                myDR("Numero") = mregFra.numero
                myDR("Fecha") = mregFra.fecha
                myDR("Cl_Id") = mregFra.Cl_Id
                myDR("Base") = mregFra.base 'tBase 04/06/08
                myDR("IVA") = mregFra.Iva  'tIva 04/06/08
                myDR("CuotaIVA") = mregFra.CuotaIVA
                myDR("Ret") = mregFra.Ret   '04/06/08
                myDR("ImpRet") = mregFra.ImpRet '04/06/08
                myDR("Importe") = mregFra.Importe
                myDR("FP_Id") = mregFra.FP_Id
                myDR("RIva_Id") = mregFra.RIva_Id
                myDR("Sel") = False
                myDR("Impr") = False
                myDR("Conta") = False
                myDR("ObservFra") = mregFra.ObservFra
                myDR("ObservFraImpr") = mregFra.ObservFraImpr

                myDS.Tables("Facturas").Rows.Add(myDR)
                myAdp.Update(myDS, "Facturas")
                myDR = Nothing

            Else
                ' Same number: the single loaded row is overwritten. If the id no longer matches a
                ' stored invoice, Rows(0) throws and the catch rolls back.
                If mNumero_Old = mNumero_New Then
                    myDR = myDS.Tables("Facturas").Rows(0)
                    myDR("Numero") = mregFra.numero
                    myDR("Fecha") = mregFra.fecha
                    myDR("Cl_Id") = mregFra.Cl_Id
                    myDR("Base") = mregFra.base 'tBase 04/06/08
                    myDR("IVA") = mregFra.Iva  'tIva 04/06/08
                    myDR("CuotaIVA") = mregFra.CuotaIVA 'tIva 04/06/08
                    myDR("Ret") = mregFra.Ret   '04/06/08
                    myDR("ImpRet") = mregFra.ImpRet '04/06/08
                    myDR("Importe") = mregFra.Importe
                    myDR("FP_Id") = mregFra.FP_Id
                    myDR("RIva_Id") = mregFra.RIva_Id
                    myDR("ObservFra") = mregFra.ObservFra
                    myDR("ObservFraImpr") = mregFra.ObservFraImpr
                    myAdp.Update(myDS, "Facturas")
                    myDR = Nothing
                Else
                    ' Changed number: refused when it is taken, otherwise confirmed by the user.
                    ' Answering No goes to salir with nothing written.
                    If mwCount > 0 Then
                        MsgBox("No se pueden Grabar los datos." & vbNewLine & vbNewLine & _
                        "Ya existe una Factura con ese Numero.")
                        GoTo salir
                    Else
                        If MsgBox("Se ha cambiado el Numero de la Factura." & vbNewLine & _
                        vbNewLine & "¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            GoTo salir
                        End If
                    End If
                    myDR = myDS.Tables("Facturas").Rows(0)
                    myDR("Numero") = mregFra.numero
                    myDR("Fecha") = mregFra.fecha
                    myDR("Cl_Id") = mregFra.Cl_Id
                    myDR("Base") = mregFra.base 'tBase 04/06/08
                    myDR("IVA") = mregFra.Iva  'tIva 04/06/08
                    myDR("CuotaIVA") = mregFra.CuotaIVA 'tIva 04/06/08
                    myDR("Ret") = mregFra.Ret   '04/06/08
                    myDR("ImpRet") = mregFra.ImpRet '04/06/08
                    myDR("Importe") = mregFra.Importe
                    myDR("FP_Id") = mregFra.FP_Id
                    myDR("RIva_Id") = mregFra.RIva_Id
                    myDR("ObservFra") = mregFra.ObservFra
                    myDR("ObservFraImpr") = mregFra.ObservFraImpr
                    myAdp.Update(myDS, "Facturas")
                    myDR = Nothing
                End If
            End If

            ' Reads the id back by number. This picks up the id of a newly inserted header, which
            ' the row above never set, and the duplicate checks make the number match a single
            ' row.
            mSql = "SELECT Fra_Id FROM Facturas " & _
                    "WHERE Numero = " & mNumero_New.ToString
            myCommand = New MySqlCommand(mSql, myConn)
            myCommand.Transaction = myTrans
            mregFra.Fra_Id = myCommand.ExecuteScalar
            myCommand.Dispose()

            ' Stored lines of this invoice. A new invoice has none, so every grid line is added.
            mSql = "SELECT * FROM Detalles WHERE Fra_Id = " & mregFra.Fra_Id.ToString
            myAdpDet = New MySqlDataAdapter(mSql, myConn)
            myAdpDet.SelectCommand.Transaction = myTrans
            myCBdDet = New MySqlCommandBuilder(myAdpDet)
            myAdpDet.UpdateCommand = myCBdDet.GetUpdateCommand
            myAdpDet.InsertCommand = myCBdDet.GetInsertCommand
            myAdpDet.DeleteCommand = myCBdDet.GetDeleteCommand
            myAdpDet.UpdateCommand.Transaction = myTrans
            myAdpDet.InsertCommand.Transaction = myTrans
            myAdpDet.DeleteCommand.Transaction = myTrans

            myAdpDet.FillSchema(myDS, SchemaType.Source, "Detalles")
            myAdpDet.Fill(myDS, "Detalles")

            ' Positional merge in which j counts written lines. Grid rows with an empty Concepto
            ' are skipped. The stored rows are overwritten in grid order and any further lines are
            ' added, so LineaFra runs 1, 2, 3 without gaps. Example: with 5 stored rows and 3
            ' filled lines, rows 0 to 2 are overwritten; with 7 filled lines, 5 are overwritten
            ' and 2 added.
            wRows = dgvDetalles.RowCount
            wRowsR = myDS.Tables("Detalles").Rows.Count
            j = 0
            For i = 0 To wRows - 1
                If j <= wRowsR - 1 Then
                    If dgvDetalles.Item("Concepto", i).Value <> "" Then
                        myDR = myDS.Tables("Detalles").Rows(j)
                        myDR("LineaFra") = j + 1
                        myDR("Doc") = dgvDetalles.Item("Doc", i).Value
                        myDR("Fam_Id") = dgvDetalles.Item("Fam_Id", i).Value
                        myDR("Prod_Id") = dgvDetalles.Item("Prod_Id", i).Value
                        myDR("Concepto") = dgvDetalles.Item("Concepto", i).Value
                        myDR("Unidades") = ValCDbl(dgvDetalles.Item("Unidades", i).Value)
                        myDR("Precio") = ValCDbl(dgvDetalles.Item("Precio", i).Value)
                        myDR("Dto") = ValCDbl(dgvDetalles.Item("Dto", i).Value)
                        myDR("Importe") = ValCDbl(dgvDetalles.Item("Importe", i).Value)
                        If ValCDbl(dgvDetalles.Item("Iva_Id", i).Value) = 0 Then
                            myDR("Iva_Id") = regIvadef.Iva_Id
                        Else
                            myDR("Iva_Id") = ValCDbl(dgvDetalles.Item("Iva_Id", i).Value)
                        End If
                        myDR("Fra_Id") = mregFra.Fra_Id
                        myDR("LineaAlb") = ValCDbl(dgvDetalles.Item("LineaAlb", i).Value)  '24/08/07
                        myDR("Alb_Id") = ValField(dgvDetalles.Item("Alb_Id", i).Value, "Id", 0, DBNull.Value) '17/08/07
                        myDR = Nothing
                        j = j + 1
                    End If
                Else
                    If dgvDetalles.Item("Concepto", i).Value <> "" Then
                        myDR = myDS.Tables("Detalles").NewRow
                        myDR("LineaFra") = j + 1
                        myDR("Doc") = dgvDetalles.Item("Doc", i).Value
                        myDR("Fam_Id") = dgvDetalles.Item("Fam_Id", i).Value
                        myDR("Prod_Id") = dgvDetalles.Item("Prod_Id", i).Value
                        myDR("Concepto") = dgvDetalles.Item("Concepto", i).Value
                        myDR("Unidades") = ValCDbl(dgvDetalles.Item("Unidades", i).Value)
                        myDR("Precio") = ValCDbl(dgvDetalles.Item("Precio", i).Value)
                        myDR("Dto") = ValCDbl(dgvDetalles.Item("Dto", i).Value)
                        myDR("Importe") = ValCDbl(dgvDetalles.Item("Importe", i).Value)
                        If ValCDbl(dgvDetalles.Item("Iva_Id", i).Value) = 0 Then
                            myDR("Iva_Id") = regIvadef.Iva_Id
                        Else
                            myDR("Iva_Id") = ValCDbl(dgvDetalles.Item("Iva_Id", i).Value)
                        End If
                        myDR("Fra_Id") = mregFra.Fra_Id
                        myDR("LineaAlb") = ValCDbl(dgvDetalles.Item("LineaAlb", i).Value)  ' 24/08/07
                        myDR("Alb_Id") = ValField(dgvDetalles.Item("Alb_Id", i).Value, "Id", 0, DBNull.Value)   ' 17/08/07
                        myDS.Tables("Detalles").Rows.Add(myDR)
                        myDR = Nothing
                        j = j + 1
                    End If
                End If
            Next

            ' Stored rows past the last written line are deleted. With 5 stored and j = 3, i runs
            ' from 4 to 5 and deletes indexes 3 and 4.
            If j < wRowsR Then
                For i = j + 1 To wRowsR
                    myDS.Tables("Detalles").Rows(i - 1).Delete()
                Next
            End If

            ' One Update sends the overwrites, additions and deletions together.
            myAdpDet.Update(myDS, "Detalles")

            ' Receipts are touched only when the box is checked or the number changed. A changed
            ' number alone leaves amounts and dates as stored and only renumbers the receipts.
            If chkVtos.Checked = True Or mNumero_Old <> mNumero_New Then
                mSql = "SELECT * FROM Recibos WHERE Fra_Id=" & CStr(mregFra.Fra_Id)

                myAdpRec = New MySqlDataAdapter(mSql, myConn)
                myAdpRec.SelectCommand.Transaction = myTrans
                myCBdRec = New MySqlCommandBuilder(myAdpRec)
                myAdpRec.UpdateCommand = myCBdRec.GetUpdateCommand
                myAdpRec.InsertCommand = myCBdRec.GetInsertCommand
                myAdpRec.DeleteCommand = myCBdRec.GetDeleteCommand
                myAdpRec.UpdateCommand.Transaction = myTrans
                myAdpRec.InsertCommand.Transaction = myTrans
                myAdpRec.DeleteCommand.Transaction = myTrans

                myAdpRec.FillSchema(myDS, SchemaType.Source, "Recibos")
                myAdpRec.Fill(myDS, "Recibos")

                ' The same positional overwrite, add and delete scheme as the lines applies here.
                ' Only due-date rows with an amount above zero count. With the box unchecked no
                ' receipt is added or deleted: the stored ones are only renumbered.
                wRows = dgvVtos.RowCount
                wRowsR = myDS.Tables("Recibos").Rows.Count
                j = 0
                For i = 0 To wRows - 1
                    If j <= wRowsR - 1 Then
                        If dgvVtos.Item("ImpVto", i).Value > 0 Then
                            myDR = myDS.Tables("Recibos").Rows(j)
                            ' "FRA " plus the invoice number padded to four digits: 42 gives FRA
                            ' 0042, and 10000 gives FRA 10000.
                            myDR("Numero") = ValString("FRA " & Format(mregFra.numero, "0000"), 0, Nothing)
                            If chkVtos.Checked = True Then
                                myDR("Cl_Id") = mregFra.Cl_Id
                                myDR("Fra_Id") = mregFra.Fra_Id
                                myDR("Importe") = dgvVtos.Item("ImpVto", i).Value
                                myDR("Lugar") = regEmp.Poblacion
                                myDR("Fecha") = mregFra.fecha
                                myDR("Vto") = dgvVtos.Item("FechaVto", i).Value
                                myDR("NPlazo") = dgvVtos.Item("NPlazo", i).Value
                                myDR("TPlazo") = dgvVtos.Item("TPlazo", i).Value
                                myDR("Sel") = False
                                myDR("Impr") = False
                                myDR("ER_Id") = 1     'TIPO NORMAL
                            End If
                            ' Receipts are sent one by one inside the loop, still within the
                            ' transaction. The Update after the loop sends what happens to the
                            ' leftover rows.
                            myAdpRec.Update(myDS, "Recibos")
                            myDR = Nothing
                            j = j + 1
                        End If
                    ElseIf chkVtos.Checked = True Then
                        If dgvVtos.Item("ImpVto", i).Value > 0 Then
                            myDR = myDS.Tables("Recibos").NewRow
                            myDR("Numero") = ValString("FRA " & Format(mregFra.numero, "0000"), 0, Nothing)
                            If chkVtos.Checked = True Then
                                myDR("Cl_Id") = mregFra.Cl_Id
                                myDR("Fra_Id") = mregFra.Fra_Id
                                myDR("Importe") = dgvVtos.Item("ImpVto", i).Value
                                myDR("Lugar") = regEmp.Poblacion
                                myDR("Fecha") = mregFra.fecha
                                myDR("Vto") = dgvVtos.Item("FechaVto", i).Value
                                myDR("NPlazo") = dgvVtos.Item("NPlazo", i).Value
                                myDR("TPlazo") = dgvVtos.Item("TPlazo", i).Value
                                myDR("Sel") = False
                                myDR("Impr") = False
                                myDR("ER_Id") = 1     'TIPO NORMAL
                            End If
                            myDS.Tables("Recibos").Rows.Add(myDR)
                            myAdpRec.Update(myDS, "Recibos")
                            myDR = Nothing
                            j = j + 1
                        End If
                    End If
                Next

                ' Indexes j to wRowsR - 1 are stored receipts not matched by a positive due date.
                ' They are deleted when the box is checked, and otherwise only get the new number.
                If j < wRowsR Then
                    For i = j + 1 To wRowsR
                        If chkVtos.Checked = True Then
                            myDS.Tables("Recibos").Rows(i - 1).Delete()
                        Else
                            myDS.Tables("Recibos").Rows(i - 1)("Numero") = ValString("FRA " & Format(mregFra.numero, "0000"), 0, Nothing)
                        End If
                    Next
                End If
                myAdpRec.Update(myDS, "Recibos")
            End If

            ' The commit makes header, lines and receipts permanent together, and only then is the
            ' form marked as having no pending changes.
            myTrans.Commit()
            mFichaChange = False

        Catch mEx
            ' The rollback undoes the whole save, so the invoice keeps the number it had, and a
            ' new one (old number 0) drops the id of its rolled-back header and is inserted again.
            mregFra.numero = mNumero_Old
            If mNumero_Old = 0 Then mregFra.Fra_Id = Nothing
            ' No transaction exists yet when opening the connection failed.
            If Not IsNothing(myTrans) Then myTrans.Rollback()
            MsgBox(mEx.Message)
        End Try
salir:
        ' Reached after a commit, after the catch and by every GoTo salir. On the GoTo paths no
        ' write has happened and no commit is reached.
        If myConn.State = ConnectionState.Open Then myConn.Close()
        ' Objects the path taken never created are still Nothing. The empty Catch keeps the error
        ' from disposing them from escaping.
        Try
            myDS.Tables.Clear()
            myDS.Dispose()
            myCBd.Dispose()
            myCBdDet.Dispose()
            myCBdRec.Dispose()
            myAdp.Dispose()
            myAdpDet.Dispose()
            myAdpRec.Dispose()
            myTrans.Dispose()
        Catch mEx5
        End Try
    End Sub

#End Region

End Class

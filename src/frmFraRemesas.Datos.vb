' Edits rows of the Remesas table and the Recibos rows linked to them through Rem_Id, on a MySQL
' connection. mregRem holds the record being edited. MostrarDatos loads it from a grid row and
' fills dtRec with its receipts; the button and key handlers change it; GuardarDatos writes it
' back and links every dtRec row to it. DuplicarRemesa and EliminarDatos copy or remove a
' remittance by id, and BorrarDatos resets everything for a new entry. After each write, dsBase's
' Recibos and Remesas tables are cleared and refilled through daRec and daRem so the grids match
' the database.
Imports MySql.Data.MySqlClient
Partial Public Class frmFraRemesas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backspace always passes. Enter normalises the text through ValCDate, using the same pattern
    ''' and Now, and parses the result into mregRem.fecha. Setting Handled keeps the Enter key out
    ''' of the box.
    ''' </summary>
    Private Sub txtRemFechaCreacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRemFechaCreacion.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Return
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtRemFechaCreacion.SelectionLength = 0
            txtRemFechaCreacion.Text = ValCDate(txtRemFechaCreacion.Text, "dd/MM/yyyy HH:mm:ss ", Now)
            mregRem.fecha = CDate(txtRemFechaCreacion.Text)
            e.Handled = True
            Return
        End If
        ' Only digits and the separators used by the dd/MM/yyyy HH:mm:ss pattern reach the box;
        ' every other typed character is swallowed.
        Dim caracteresValidos As String = "1234567890/: "
        If caracteresValidos.IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Repeats the Enter step, so leaving the box with Tab or the mouse also updates mregRem.fecha.
    ''' </summary>
    Private Sub txtRemFechaCreacion_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRemFechaCreacion.LostFocus
        txtRemFechaCreacion.SelectionLength = 0
        txtRemFechaCreacion.Text = ValCDate(txtRemFechaCreacion.Text, "dd/MM/yyyy HH:mm:ss ", Now)
        mregRem.fecha = CDate(txtRemFechaCreacion.Text)
    End Sub
    ''' <summary>
    ''' The format string ends with a space, matching the pattern that ValCDate receives in the key
    ''' handlers.
    ''' </summary>
    Private Sub btnRemFecha_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemFecha.Click
        mregRem.fecha = Now
        txtRemFechaCreacion.Text = Format(mregRem.fecha, "dd/MM/yyyy HH:mm:ss ")
    End Sub
    ''' <summary>
    ''' Rebuilds the name and the identifier from one timestamp, so Nemo and IdentificadorRemesa
    ''' share the same mregRem.fecha. A checked Financiada box adds the "FSDD" prefix; otherwise an
    ''' empty prefix is passed. Both also use the company NIF from regEmp.
    ''' </summary>
    Private Sub btnRemNombre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemNombre.Click
        mregRem.fecha = Now
        txtRemFechaCreacion.Text = Format(mregRem.fecha, "dd/MM/yyyy HH:mm:ss ")
        If chkRemFinanciada.Checked Then
            mregRem.Financiada = True
            mregRem.Nemo = IdentificadorRemesaNemo("FSDD", mregRem.fecha)
            mregRem.IdentificadorRemesa = IdentificadorRemesa("FSDD", regEmp.NIF, mregRem.fecha)
            txtRemNombre.Text = mregRem.Nemo
        Else
            mregRem.Financiada = False
            mregRem.Nemo = IdentificadorRemesaNemo("", mregRem.fecha)
            mregRem.IdentificadorRemesa = IdentificadorRemesa("", regEmp.NIF, mregRem.fecha)
            txtRemNombre.Text = mregRem.Nemo
        End If
    End Sub
    ''' <summary>
    ''' Saves mregRem by inserting or updating its Remesas row. It then reads the id back by Numero,
    ''' detaches every receipt from that id, and links each dtRec row to it. The order matters,
    ''' because the detach step must run before the relink for removed receipts to lose their link.
    ''' </summary>
    Private Sub GuardarDatos()
        ' Each check shows a message and returns before any database work, so nothing is written
        ' without a name, a bank account and a state.
        If mregRem.Nemo = "" Then
            MsgBox("Error : Falta el Nombre de la Remesa.",, "")
            Exit Sub
        End If
        If mregRem.CtaBanco_Id = 0 Then
            MsgBox("Error : No hay Cuenta de Banco seleccionada.",, "")
            Exit Sub
        End If
        If mregRem.ER_Id = 0 Then
            MsgBox("Error : No hay Estado de Remesa seleccionado.",, "")
            Exit Sub
        End If
        ' Declared outside the Try so the cleanup block can reach them. If creation failed they
        ' stay Nothing, and the empty Catch swallows the resulting Dispose error.
        Dim cmdRem As MySqlCommandBuilder = Nothing
        Dim daRemesa As MySqlDataAdapter = Nothing
        Dim dtsRem As DataSet = Nothing
        Try
            ' Every save forces ExtracUnico to True and Servicio to "SEPA". ServicioLocal comes
            ' from the combo's current item.
            mregRem.ExtracUnico = True
            mregRem.Servicio = "SEPA"
            mregRem.ServicioLocal = cmbRemServicio.SelectedItem
            dtsRem = New DataSet
            ' After BorrarDatos, Rem_Id is 0, so this query finds no row and the insert branch
            ' runs.
            Dim strSql As String = "SELECT * FROM Remesas WHERE Rem_Id = " & mregRem.Rem_Id.ToString
            daRemesa = New MySqlDataAdapter(strSql, myConn)
            ' The builder derives the INSERT, UPDATE and DELETE commands from the SELECT.
            ' FillSchema loads the table's primary key, so the update can locate the stored row.
            cmdRem = New MySqlCommandBuilder(daRemesa)
            daRemesa.UpdateCommand = cmdRem.GetUpdateCommand
            daRemesa.InsertCommand = cmdRem.GetInsertCommand
            daRemesa.DeleteCommand = cmdRem.GetDeleteCommand
            daRemesa.FillSchema(dtsRem, SchemaType.Source, "Rem")
            daRemesa.Fill(dtsRem, "Rem")
            ' With no row found, a new row is built from mregRem. Update sends it as an INSERT
            ' because its state is Added.
            If dtsRem.Tables("Rem").Rows.Count = 0 Then
                Dim drwRem As DataRow = dtsRem.Tables("Rem").NewRow()
                With drwRem
                    .Item("Numero") = mregRem.Nemo
                    .Item("NumRec") = mregRem.NumRec
                    .Item("Importe") = mregRem.Importe
                    .Item("CtaBanco_Id") = mregRem.CtaBanco_Id
                    .Item("FechaCreacion") = mregRem.fecha
                    .Item("FechaVto") = mregRem.Vto
                    .Item("MsgId") = mregRem.IdentificadorRemesa
                    .Item("Servicio") = mregRem.Servicio
                    .Item("ServLocal") = mregRem.ServicioLocal
                    .Item("Financiada") = mregRem.Financiada
                    .Item("ER_Id") = mregRem.ER_Id
                End With
                dtsRem.Tables("Rem").Rows.Add(drwRem)
                daRemesa.Update(dtsRem, "Rem")
                drwRem = Nothing
            Else
                ' Assigning the columns marks the existing row Modified, so Update sends an UPDATE
                ' keyed on its primary key.
                Dim drwRem As DataRow = dtsRem.Tables("Rem").Rows(0)
                With drwRem
                    .Item("Numero") = mregRem.Nemo
                    .Item("NumRec") = mregRem.NumRec
                    .Item("Importe") = mregRem.Importe
                    .Item("CtaBanco_Id") = mregRem.CtaBanco_Id
                    .Item("FechaCreacion") = mregRem.fecha
                    .Item("FechaVto") = mregRem.Vto
                    .Item("MsgId") = mregRem.IdentificadorRemesa
                    .Item("Servicio") = mregRem.Servicio
                    .Item("ServLocal") = mregRem.ServicioLocal
                    .Item("Financiada") = mregRem.Financiada
                    .Item("ER_Id") = mregRem.ER_Id
                    daRemesa.Update(dtsRem, "Rem")
                    drwRem = Nothing
                End With
            End If
            dtsRem.Tables("Rem").Rows.Clear()
            dsBase.Tables("Remesas").Rows.Clear()
            daRemesa.Fill(dsBase, "Remesas")
            ' Drops the working table so dtsRem holds nothing when it is disposed below.
            If Not IsNothing(dtsRem.Tables("Rem")) Then dtsRem.Tables.Remove("Rem")

            ' Fill and Update leave the connection closed when they found it closed, so it is
            ' reopened before ExecuteScalar.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            ' For an inserted row this is where its database id first becomes known. If several
            ' rows share the name, ExecuteScalar returns the id of the first row.
            strSql = "SELECT Rem_Id FROM Remesas WHERE Numero = @Numero"
            cmdCommand = New MySqlCommand(strSql, myConn)
            cmdCommand.Parameters.AddWithValue("@Numero", mregRem.Nemo)
            mregRem.Rem_Id = ValCDbl(cmdCommand.ExecuteScalar)
            cmdCommand.Dispose()

            If myConn.State = ConnectionState.Closed Then myConn.Open()
            ' Detaches every stored receipt, and the loop below reattaches the rows in dtRec.
            ' Example: stored receipts A, B, C and dtRec holding B, C, D leave A with a null
            ' Rem_Id and B, C, D linked.
            strSql = "UPDATE Recibos SET Rem_Id = Null WHERE Rem_Id = " & mregRem.Rem_Id.ToString
            cmdCommand = New MySqlCommand(strSql, myConn)
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()

            Dim drw As DataRow
            ' Changing Rem_Id marks each row Modified, so daRec.Update writes all of them through
            ' its update command.
            For Each drw In dtRec.Rows
                drw("Rem_Id") = mregRem.Rem_Id
            Next
            daRec.Update(dtRec)

            dsBase.Tables("Recibos").Clear()
            daRec.Fill(dsBase, "Recibos")
            dsBase.Tables("Remesas").Clear()
            daRem.Fill(dsBase, "Remesas")
        Catch ex As Exception
            MsgBox(ex.Message,, "")
        End Try
        ' Runs on both success and failure, because the Catch only shows the message and does not
        ' rethrow.
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            cmdRem.Dispose()
            daRemesa.Dispose()
            dtsRem.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a copy of the Remesas row named with a "COP" prefix, then copies the source's
    ''' receipts onto it. It stops if a row with the copy's name already exists.
    ''' </summary>
    Private Sub DuplicarRemesa(ByVal IdRemesa As Long)
        ' ----- Añade una copia de la Remesa con Id pasado y sus recibos con la misma ER
        Dim cmdRec As MySqlCommandBuilder = Nothing
        Dim cmdRem As MySqlCommandBuilder = Nothing
        Dim daRec As MySqlDataAdapter = Nothing
        Dim daRemesa As MySqlDataAdapter = Nothing
        Dim dtsRem As DataSet = Nothing
        Try
            dtsRem = New DataSet
            Dim strSql As String = "SELECT * FROM Remesas WHERE Rem_Id = " & IdRemesa.ToString
            daRemesa = New MySqlDataAdapter(strSql, myConn)
            cmdRem = New MySqlCommandBuilder(daRemesa)
            daRemesa.UpdateCommand = cmdRem.GetUpdateCommand
            daRemesa.InsertCommand = cmdRem.GetInsertCommand
            daRemesa.DeleteCommand = cmdRem.GetDeleteCommand
            daRemesa.FillSchema(dtsRem, SchemaType.Source, "Rem")
            daRemesa.Fill(dtsRem, "Rem")
            If dtsRem.Tables("Rem").Rows.Count = 0 Then
                MsgBox("Error : No se encuentra la Remesa Origen",, "")
                Exit Sub
            End If
            Dim drwRemO As DataRow = dtsRem.Tables("Rem").Rows(0)
            Dim drwRemD As DataRow = dtsRem.Tables("Rem").NewRow()
            ' ItemArray copies every column, including the source key. Numero and Rem_Id are then
            ' overwritten, and the copy's real id is read back by name after the insert.
            drwRemD.ItemArray = drwRemO.ItemArray
            Dim strNumero As String = drwRemO.Item("Numero")
            ' Example: "R001 " becomes "COPR001". A trimmed name over 22 characters is cut to 25
            ' in total, so the copy keeps "COP" plus the first 22 characters.
            strNumero = "COP" & strNumero.Trim
            If strNumero.Length > 25 Then strNumero = Mid(strNumero, 1, 25)
            drwRemD("Numero") = strNumero
            drwRemD("Rem_Id") = 0

            ' Existence check on the copy's name. A match ends the Try with Exit Try, so no insert
            ' or receipt copy happens, but the close and dispose code still runs.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            strSql = "SELECT Rem_Id FROM Remesas WHERE Numero = @Numero"
            cmdCommand = New MySqlCommand(strSql, myConn)
            cmdCommand.Parameters.AddWithValue("@Numero", strNumero)
            Dim lngRemId As Long = ValCDbl(cmdCommand.ExecuteScalar)
            cmdCommand.Dispose()
            If lngRemId > 0 Then
                strMensaje = "Ya existe una Copia de esta Remesa." & vbCrLf & vbCrLf
                strMensaje += "Modifique el Nombre de la Copia existente antes de Duplicar esta Remesa"
                MsgBox(strMensaje,, "")
                Exit Try
            End If

            dtsRem.Tables("Rem").Rows.Add(drwRemD)
            daRemesa.Update(dtsRem, "Rem")
            drwRemO = Nothing
            drwRemD = Nothing
            dsBase.Tables("Remesas").Clear()
            daRem.Fill(dsBase, "Remesas")

            ' Reads back the id of the row just inserted so the copied receipts can point at it.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            strSql = "SELECT Rem_Id FROM Remesas WHERE Numero = @Numero"
            cmdCommand = New MySqlCommand(strSql, myConn)
            cmdCommand.Parameters.AddWithValue("@Numero", strNumero)
            lngRemId = ValCDbl(cmdCommand.ExecuteScalar)
            cmdCommand.Dispose()

            ' The source receipts go into a second table, "Rec", in the same DataSet, with its own
            ' builder-generated commands.
            strSql = "SELECT * FROM Recibos WHERE Rem_Id = " & IdRemesa.ToString
            daRec = New MySqlDataAdapter(strSql, myConn)
            cmdRec = New MySqlCommandBuilder(daRec)
            daRec.UpdateCommand = cmdRec.GetUpdateCommand
            daRec.InsertCommand = cmdRec.GetInsertCommand
            daRec.DeleteCommand = cmdRec.GetDeleteCommand
            daRec.FillSchema(dtsRem, SchemaType.Source, "Rec")
            daRec.Fill(dtsRem, "Rec")
            Dim drwRecO As DataRow
            ' The upper bound is evaluated once when the loop starts, so copies appended inside it
            ' are not copied again. With 3 source rows, i runs 0 to 2 and the table ends with 6
            ' rows.
            For i As Integer = 0 To dtsRem.Tables("Rec").Rows.Count - 1
                Dim drwRecD As DataRow = dtsRem.Tables("Rec").NewRow()
                drwRecO = dtsRem.Tables("Rec").Rows(i)
                With drwRecD
                    ' Receipt numbers get the "COP" prefix without the 25-character cut applied to
                    ' the remittance name. Obs is emptied, Rem_Id points at the copy, and unlisted
                    ' columns keep the new row's defaults.
                    .Item("Numero") = "COP" & drwRecO.Item("Numero")
                    .Item("NPlazo") = drwRecO.Item("NPlazo")
                    .Item("TPlazo") = drwRecO.Item("TPlazo")
                    .Item("Lugar") = drwRecO.Item("Lugar")
                    .Item("Importe") = drwRecO.Item("Importe")
                    .Item("Fecha") = drwRecO.Item("Fecha")
                    .Item("Vto") = drwRecO.Item("Vto")
                    .Item("Cl_Id") = drwRecO.Item("Cl_Id")
                    .Item("Fra_Id") = drwRecO.Item("Fra_Id")
                    .Item("Sel") = drwRecO.Item("Sel")
                    .Item("Impr") = drwRecO.Item("Impr")
                    .Item("ER_Id") = drwRecO.Item("ER_Id")
                    .Item("Obs") = ""
                    .Item("Rem_Id") = lngRemId
                End With
                dtsRem.Tables("Rec").Rows.Add(drwRecD)
            Next
            ' Only the Added rows are sent as INSERTs; the unchanged source rows are not written.
            daRec.Update(dtsRem, "Rec")
        Catch ex As Exception
            MsgBox(ex.Message,, "")
        End Try
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            cmdRem.Dispose()
            cmdRec.Dispose()
            daRemesa.Dispose()
            daRec.Dispose()
            dtsRem.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies the chosen grid row into mregRem, mregCtaBanco and mregER, shows it, then reloads
    ''' dtRec with that remittance's receipts, joined to client and state data and ordered by Vto.
    ''' daRec's SelectCommand is replaced here, so later daRec.Fill calls elsewhere in the form run
    ''' this per-remittance query.
    ''' </summary>
    Private Sub MostrarDatos(ByVal pFila As Integer)
        Try
            If dgvRemesas.RowCount = 0 Then Exit Sub
            mregRem.Rem_Id = dgvRemesas.Item("Rem_Id", pFila).Value
            mregRem.Nemo = dgvRemesas.Item("Numero", pFila).Value
            mregRem.NumRec = dgvRemesas.Item("NumRec", pFila).Value
            mregRem.Importe = dgvRemesas.Item("Importe", pFila).Value
            mregRem.CtaBanco_Id = dgvRemesas.Item("CtaBanco_Id", pFila).Value
            ' The dates go through ValField with "0:00:00" as the fallback instead of being
            ' assigned directly like the other columns.
            mregRem.fecha = ValField(dgvRemesas.Item("FechaCreacion", pFila).Value, "Date", 0, "0:00:00")
            mregRem.Vto = ValField(dgvRemesas.Item("FechaVto", pFila).Value, "Date", 0, "0:00:00")
            mregRem.IdentificadorRemesa = dgvRemesas.Item("MsgId", pFila).Value
            mregRem.Servicio = dgvRemesas.Item("Servicio", pFila).Value
            mregRem.ServicioLocal = dgvRemesas.Item("ServLocal", pFila).Value
            mregRem.Financiada = dgvRemesas.Item("Financiada", pFila).Value
            mregRem.ER_Id = dgvRemesas.Item("ER_Id", pFila).Value
            mregCtaBanco.CtaBanco_Id = mregRem.CtaBanco_Id
            mregCtaBanco.Banco = dgvRemesas.Item("Banco", pFila).Value
            mregCtaBanco.BIC = dgvRemesas.Item("BIC", pFila).Value
            mregCtaBanco.IBAN = dgvRemesas.Item("IBAN", pFila).Value
            mregCtaBanco.SufijoRecibos = dgvRemesas.Item("SufijoRecibos", pFila).Value
            mregER.ER_Id = mregRem.ER_Id
            mregER.Nombre = dgvRemesas.Item("Nombre", pFila).Value
            ' FindString returns -1 when no entry matches, which leaves the combo with no
            ' selection.
            cmbRemServicio.SelectedIndex = cmbRemServicio.FindString(mregRem.ServicioLocal)
            txtRemNombre.Text = mregRem.Nemo
            txtRemFechaCreacion.Text = mregRem.fecha
            lblRemNumRecibos.Text = mregRem.NumRec
            lblRemImporte.Text = Format(mregRem.Importe, "#,##0.00")
            chkRemFinanciada.Checked = mregRem.Financiada
            lblRemBanco.Text = mregCtaBanco.Banco
            lblRemBIC.Text = mregCtaBanco.BIC
            lblRemIBAN.Text = mregCtaBanco.IBAN
            lblRemSufijo.Text = mregCtaBanco.SufijoRecibos
            lblRemEstRem.Text = mregER.Nombre
            ' Fill appends rows, so the previous remittance's receipts are cleared first.
            dtRec.Rows.Clear()
            strQry = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Recibos.Lugar,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,Recibos.Rem_Id,EstRec.Nombre AS ERNombre,Clientes.NIF,Clientes.Banco,Clientes.BIC,Clientes.IBAN,Clientes.MandatoRef,Clientes.MandatoFecha,Clientes.CliAsJuridica,Recibos.Fra_Id"
            strQry += " FROM EstRec INNER JOIN"
            strQry += "(Recibos INNER JOIN Clientes"
            strQry += " ON Recibos.Cl_Id = Clientes.Cl_Id)"
            strQry += " ON Recibos.ER_Id = EstRec.ER_Id"
            strQry += " WHERE Recibos.Rem_Id = " & mregRem.Rem_Id.ToString
            strQry += " ORDER BY Recibos.Vto"
            daRec.SelectCommand.CommandText = strQry
            daRec.Fill(dtRec)
        Catch ex As Exception
            MsgBox(ex.Message,, "")
        End Try
    End Sub
    ''' <summary>
    ''' Runs both statements in one transaction, so the receipt change and the remittance delete are
    ''' applied together or not at all. The grids are refreshed only after the commit.
    ''' </summary>
    Private Sub EliminarDatos(ByVal IdRemesa As Long, ByVal EliminarRecibos As Boolean)
        ' ----- Elimina la Remesa, y borra o no sus Recibos según EliminarRecibos
        Dim tran As MySqlTransaction = Nothing

        Try
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            tran = myConn.BeginTransaction()

            ' Receipts are deleted or detached before the Remesas row is removed, so none is left
            ' pointing at a missing id.
            If EliminarRecibos Then
                strQry = "DELETE FROM Recibos WHERE Rem_Id = " & IdRemesa.ToString
                cmdCommand = New MySqlCommand(strQry, myConn)
                cmdCommand.Transaction = tran
                cmdCommand.ExecuteNonQuery()
                cmdCommand.Dispose()
            Else
                strQry = "UPDATE Recibos SET Rem_Id = Null WHERE Rem_Id = " & IdRemesa.ToString
                cmdCommand = New MySqlCommand(strQry, myConn)
                cmdCommand.Transaction = tran
                cmdCommand.ExecuteNonQuery()
                cmdCommand.Dispose()
            End If
            strQry = "DELETE FROM Remesas WHERE Rem_Id = " & IdRemesa.ToString
            cmdCommand = New MySqlCommand(strQry, myConn)
            cmdCommand.Transaction = tran
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()

            tran.Commit()

            dsBase.Tables("Recibos").Clear()
            daRec.Fill(dsBase, "Recibos")
            dsBase.Tables("Remesas").Clear()
            daRem.Fill(dsBase, "Remesas")
        Catch ex As Exception
            ' Rollback undoes whichever of the statements already ran.
            tran.Rollback()
            MsgBox(ex.Message,, "")
        End Try
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            tran.Dispose()
            cmdCommand.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resets the edited record for a new entry. Rem_Id 0 makes the next GuardarDatos insert. The
    ''' "0:00:00" strings convert implicitly to time-only date values. mregRem's Financiada,
    ''' Servicio and ServicioLocal are not reset here.
    ''' </summary>
    Private Sub BorrarDatos()
        mregRem.Rem_Id = 0
        mregRem.CtaBanco_Id = 0
        mregRem.ER_Id = 0
        mregRem.Nemo = ""
        mregRem.IdentificadorRemesa = ""
        mregRem.fecha = "0:00:00"
        mregRem.Vto = "0:00:00"
        mregRem.NumRec = 0
        mregRem.Importe = 0
        mregCtaBanco.CtaBanco_Id = 0
        mregCtaBanco.Banco = ""
        mregCtaBanco.BIC = ""
        mregCtaBanco.IBAN = ""
        mregER.ER_Id = 0
        mregER.Nombre = ""
        txtRemNombre.Text = ""
        txtRemFechaCreacion.Text = ""
        lblRemEstRem.Text = ""
        lblRemBanco.Text = ""
        lblRemBIC.Text = ""
        lblRemIBAN.Text = ""
        lblRemSufijo.Text = ""
        chkRemFinanciada.Checked = False
        dtRec.Clear()
        lblRemNumRecibos.Text = ""
        lblRemImporte.Text = ""
    End Sub
    ''' <summary>
    ''' Header clicks report RowIndex -1 and are ignored.
    ''' </summary>
    Private Sub dgvRemesas_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRemesas.CellClick
        If e.RowIndex < 0 Then Exit Sub
        MostrarDatos(e.RowIndex)
    End Sub
    ''' <summary>
    ''' The list dialog signals a choice through the shared SelectItem flag and fills regER. The
    ''' flag is cleared so later dialogs start false.
    ''' </summary>
    Private Sub btnListER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListER.Click
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregER = regER
            mregRem.ER_Id = regER.ER_Id
            lblRemEstRem.Text = mregER.Nombre
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the totals from dtRec. Vto takes the first row's due date, which is the earliest
    ''' when dtRec was loaded by MostrarDatos's ORDER BY. Example: amounts 100, 50.5 and 20 give
    ''' NumRec 3 and a label of "170.50". An empty table gives zeros and leaves Vto unchanged.
    ''' </summary>
    Private Sub btnCalcular_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcular.Click
        Dim Importe As Double = 0.0
        Dim Recibos As Integer = 0
        For Each drw As DataRow In dtRec.Rows
            Importe += drw.Item("Importe")
            If Recibos = 0 Then mregRem.Vto = drw.Item("Vto")
            Recibos += 1
        Next
        mregRem.NumRec = Recibos
        mregRem.Importe = Importe
        lblRemImporte.Text = Format(Importe, "#,##0.00")
        lblRemNumRecibos.Text = Recibos.ToString
    End Sub
    ''' <summary>
    ''' Tab index 2 shows pnlConfig; any other tab shows pnlConfigRem.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 2 Then
            pnlConfig.Visible = True
            pnlConfigRem.Visible = False
        Else
            pnlConfigRem.Visible = True
            pnlConfig.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen invoice's id in mSelFraId and shows its number.
    ''' </summary>
    Private Sub btnListFacturas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFacturas.Click
        frmFraListados.Listado = "Facturas"
        frmFraListados.ShowDialog()
        If SelectItem Then
            mSelFraId = regFra.Fra_Id
            txtFactura.Text = regFra.numero
            SelectItem = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen client's id in mSelCliId and shows its Cuenta value.
    ''' </summary>
    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mSelCliId = regCli.Cl_Id
            txtCliente.Text = regCli.Cuenta
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen state's id in mSelERRecId, separate from the remittance's own state set by
    ''' btnListER_Click.
    ''' </summary>
    Private Sub btnListEstado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListEstado.Click
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mSelERRecId = regER.ER_Id
            txtEstado.Text = regER.Nombre
        End If
    End Sub

End Class

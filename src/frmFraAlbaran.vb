Imports MySql.Data.MySqlClient

''' <summary>
''' Albaranes: abre, crea, guarda y elimina un albaran (cabecera en Albaranes, lineas en Detalles
''' por Alb_Id y LineaAlb), como frmFraFactura hace con las facturas. Un albaran facturado
''' (FraNum > 0) lleva su factura al dia al guardarse, con FacturarAlbaran.
''' </summary>
Public Class frmFraAlbaran

    ''' <summary>
    ''' Holds the grid's active editing control. EditingControlShowing sets it each time a cell
    ''' enters edit mode, so currentEditor_KeyPress can read and rewrite the text being typed.
    ''' </summary>
    Private WithEvents currentEditor As Control

    ''' <summary>
    ''' Client and header of the delivery note on screen. NuevoAlbaran replaces both with fresh
    ''' records and AbrirAlbaran fills them from the database. GuardarAlbaran reads Cl_Id, FP_Id,
    ''' RIva_Id and Alb_Id from them, and writes back Alb_Id, fecha and numero.
    ''' </summary>
    Private mregCli As datCli
    Private mregAlb As datAlb

    ''' <summary>
    ''' Totals that Recalcular derives from the grid and GuardarAlbaran writes into the header row.
    ''' tImporte is always the rounded sum of tBase and tIva.
    ''' </summary>
    Private tBase As Double
    Private tIva As Double
    Private tImporte As Double

    ''' <summary>
    ''' True after any edit. It is cleared by NuevoAlbaran, by AbrirAlbaran and by a successful
    ''' save. FormClosing and ToolStrip1 check it to offer saving before the note is lost.
    ''' </summary>
    Private mFichaChange As Boolean

    Private Sub frmFraAlbaran_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The "Salir" button clears the flag before closing, so leaving by that button skips this
        ' prompt and discards changes.
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                GuardarAlbaran()
            End If
        End If

        Me.Dispose()

    End Sub

    ''' <summary>
    ''' The form is shown and DoEvents runs before the grid setup, so the maximized MDI child
    ''' appears with the wait cursor while the columns are built.
    ''' </summary>
    Private Sub frmFraAlbaran_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor

        ''Configurar DataGridView dgvDetalles
        dgvDetalles.RowHeadersVisible = False
        dgvDetalles.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvDetalles.MultiSelect = False
        dgvDetalles.AllowUserToAddRows = False
        dgvDetalles.AllowUserToResizeColumns = False
        dgvDetalles.AllowUserToResizeRows = False

        ''Nombres de las Columnas (LineaFra y Fra_Id guardan la linea en su factura si esta facturado)
        dgvDetalles.Columns.Add("LineaAlb", "Nº")
        dgvDetalles.Columns.Add("Doc", "Doc")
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
        dgvDetalles.Columns.Add("LineaFra", "LineaFra")
        dgvDetalles.Columns.Add("Fra_Id", "Fra_Id")

        ''Tamaño de Columnas
        dgvDetalles.Columns("LineaAlb").Width = 25 * 1
        dgvDetalles.Columns("Doc").Width = 25 * 1
        dgvDetalles.Columns("Fam").Width = 25 * 2
        dgvDetalles.Columns("Codigo").Width = 25 * 4
        dgvDetalles.Columns("Concepto").Width = 25 * 10
        dgvDetalles.Columns("Unidades").Width = 25 * 4
        dgvDetalles.Columns("Precio").Width = 25 * 4
        dgvDetalles.Columns("Dto").Width = 25 * 2
        dgvDetalles.Columns("Importe").Width = 25 * 4
        dgvDetalles.Columns("Iva").Width = 25 * 2
        ' These columns carry the keys of each line: family, product, IVA type and its invoice
        ' line. GuardarAlbaran writes them back to Detalles.
        For Each sCol As String In New String() {"Fam_Id", "Prod_Id", "Iva_Id", "LineaFra", "Fra_Id"}
            dgvDetalles.Columns(sCol).Visible = False
        Next

        ''Formato y ReadOnly de Columnas
        For Each sCol As String In New String() {"Unidades", "Precio", "Dto", "Importe", "Iva"}
            dgvDetalles.Columns(sCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgvDetalles.Columns(sCol).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' LineaAlb is numbered by code, Fam and Codigo come from the chosen product, and Importe
        ' is computed by CalcularImporte. The user types only Doc, Concepto, Unidades, Precio and
        ' Dto.
        For Each sCol As String In New String() {"LineaAlb", "Fam", "Codigo", "Importe", "Iva"}
            dgvDetalles.Columns(sCol).ReadOnly = True
        Next
        ' Sorting is disabled because the row order is the order saved as LineaAlb 1..n.
        For Each dgCol As DataGridViewColumn In dgvDetalles.Columns
            dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ''Configurar DataGridView dgvIvas
        dgvIvas.RowHeadersVisible = False
        dgvIvas.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvIvas.MultiSelect = False
        dgvIvas.ReadOnly = True
        dgvIvas.AllowUserToAddRows = False
        dgvIvas.AllowUserToResizeColumns = False
        dgvIvas.AllowUserToResizeRows = False
        dgvIvas.Columns.Add("Base", "Base Imp")
        dgvIvas.Columns.Add("Iva", "% Iva")
        dgvIvas.Columns.Add("cIva", "Cuota")
        dgvIvas.Columns.Add("Rec", "% Rec")
        dgvIvas.Columns.Add("cRec", "Cuota")
        For Each dgCol As DataGridViewColumn In dgvIvas.Columns
            ' The two percentage columns are 50 pixels wide and the amount columns 100.
            dgCol.Width = If(dgCol.Name = "Iva" Or dgCol.Name = "Rec", 25 * 2, 25 * 4)
            dgCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgCol.DefaultCellStyle.Format = "#,##0.00"
            dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ''Botones de Formulario
        ToolTip1.SetToolTip(btnFechaAlb, "Poner Fecha Actual")
        ToolTip1.SetToolTip(btnListClientes, "Listado de Clientes")
        ToolTip1.SetToolTip(btnListFP, "Listado Formas de Pago")

        ' Una tecla en los datos del cliente abre el listado de clientes, como en Facturas.
        AddHandler txtCliCodigo.KeyPress, AddressOf btnListClientes_Click
        ' KeyPressEventArgs derives from EventArgs, so the click handler can also take these key
        ' events.
        AddHandler txtCliNombre.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliDireccion.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliNIF.KeyPress, AddressOf btnListClientes_Click

        ''Nuevo Albaran
        NuevoAlbaran()

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        ' Before leaving the current note by any toolbar action, the user is asked to save.
        ' Guardar saves anyway and Eliminar asks its own question, so both are excluded. After a
        ' successful save the note is reopened, so the screen shows what was stored.
        If mFichaChange And _
            e.ClickedItem.Text <> "Eliminar" And _
            e.ClickedItem.Text <> "Guardar" Then

            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                If GuardarAlbaran() Then AbrirAlbaran(mregAlb.numero)
            End If

        End If

        ' The cases match the button caption text, so changing a button's Text stops its case from
        ' running.
        Select Case e.ClickedItem.Text
            Case "Abrir"

                ' The list dialog returns its choice through the shared SelectItem flag and
                ' regAlb. The flag is reset at once, so a later dialog does not see a stale
                ' selection.
                frmFraListados.Listado = "Albaranes"
                frmFraListados.ShowDialog()

                If SelectItem Then
                    SelectItem = False
                    ' frmFraMensaje is shown modeless as a wait notice while AbrirAlbaran runs,
                    ' then closed.
                    frmFraMensaje.lblMensaje.Text = "Abriendo el Albaran numero : " & regAlb.numero.ToString & vbCrLf & vbCrLf & "¡Espere por favor!"
                    frmFraMensaje.Show()
                    AbrirAlbaran(regAlb.numero)
                    frmFraMensaje.Close()
                End If

            Case "Nuevo"

                NuevoAlbaran()

            Case "Guardar"

                Me.Cursor = Cursors.WaitCursor
                frmFraMensaje.lblMensaje.Text = "Guardando el Albaran." & vbCrLf & vbCrLf & "¡Espere por favor!"
                frmFraMensaje.Show()

                ' Reopening after the save reloads the lines from Detalles. Rows without a concept
                ' disappear and the rest show numbered 1..n.
                If GuardarAlbaran() Then AbrirAlbaran(mregAlb.numero)

                frmFraMensaje.Close()
                Me.Cursor = Cursors.Default

            Case "Eliminar"

                ' Solo un albaran guardado se puede eliminar.
                If mregAlb.Alb_Id > 0 Then

                    Dim msg As String
                    msg = "¿Desea Eliminar el Albaran?" & vbCrLf & vbCrLf
                    If mregAlb.FraNum > 0 Then
                        msg &= "El Albaran se quitará de la Factura " & mregAlb.FraNum.ToString & "." & vbCrLf
                        msg &= "¡Atención! Si es el último Albaran de la Factura, esta se queda vacia, pero NO se Elimina."
                    End If

                    If MsgBox(msg, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor
                        frmFraMensaje.lblMensaje.Text = "Eliminando el Albaran." & vbCrLf & vbCrLf & "¡Espere por favor!"
                        frmFraMensaje.Show()

                        ' After deletion the form is reset to a new note, so mregAlb no longer
                        ' points at the deleted record.
                        EliminarAlbaran(mregAlb.numero, 0)
                        NuevoAlbaran()

                        frmFraMensaje.Close()
                        Me.Cursor = Cursors.Default
                    End If
                End If

            Case "Salir"

                ' Clearing the flag before Close stops FormClosing from asking to save.
                mFichaChange = False
                Me.Close()

        End Select

    End Sub

    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click

        ' The client card opens modally with Tag "Salir". A selection comes back through
        ' SelectItem and regCli.
        frmFraFichaClientes.Tag = "Salir"
        frmFraFichaClientes.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregCli = regCli

            ' El albaran toma la forma de pago y el regimen de Iva del cliente
            mregAlb.RIva_Id = mregCli.RIva_Id

            txtCliCodigo.Text = mregCli.Codigo
            txtCliNombre.Text = mregCli.Cuenta
            txtCliDireccion.Text = mregCli.Direccion
            txtCliNIF.Text = mregCli.NIF
            txtObservCliente.Text = mregCli.ObservInt
            txtObservAlbaranImp.Text = mregCli.ObservAlb
            txtObservFactura.Text = mregCli.ObservFra

            ' If the client's FP_Id matches no row in FP, LeerFP puts the default payment method
            ' instead.
            LeerFP(mregCli.FP_Id)
            Recalcular()

            mFichaChange = True
        End If

    End Sub

    Private Sub btnListFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFP.Click

        frmFraListados.Listado = "FP"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregAlb.FP_Id = regFP.FP_Id
            txtFP.Text = regFP.Nombre
            mFichaChange = True
        End If

    End Sub

    Private Sub btnFechaAlb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFechaAlb.Click

        txtFechaAlb.Text = dateEjer
        mFichaChange = True

    End Sub

    ''' <summary>
    ''' La forma de pago por su Id; si no existe, la forma de pago por defecto.
    ''' </summary>
    Private Sub LeerFP(ByVal FP_Id As Long)
        ' Sets both mregAlb.FP_Id and the text box, so the saved Id and the shown name stay in
        ' step.
        Dim dsx As New DataSet
        Dim dbAdapter As New MySqlDataAdapter("SELECT * FROM FP WHERE FP_Id = @FP_Id", myConn)

        dbAdapter.SelectCommand.Parameters.AddWithValue("@FP_Id", FP_Id)
        dbAdapter.Fill(dsx, "FP")

        ' For example, a client with an FP_Id that no longer exists gets regFPdef, and that Id is
        ' saved with the note.
        If dsx.Tables("FP").Rows.Count = 0 Then
            mregAlb.FP_Id = regFPdef.FP_Id
            txtFP.Text = regFPdef.Nombre
        Else
            mregAlb.FP_Id = CLng(dsx.Tables("FP").Rows(0).Item("FP_Id"))
            txtFP.Text = CStr(dsx.Tables("FP").Rows(0).Item("Nombre"))
        End If

        dbAdapter.Dispose()
        dsx.Dispose()
    End Sub

    Private Sub NuevoAlbaran()
        Dim iComm As MySqlCommand
        Dim oDat As DateTime
        Dim oNumAlb As Long

        Me.Cursor = Cursors.WaitCursor

        ' El siguiente numero al mayor guardado, con la ultima fecha; sin albaranes, el 1 con la
        ' fecha del ejercicio.
        Try
            ' Max on an empty table returns DBNull, and assigning it to the Long throws. The Catch
            ' then starts numbering at 1 with dateEjer. Otherwise a largest number of 41 gives 42,
            ' shown as "00042".
            iComm = New MySqlCommand("SELECT Max(Numero) AS MaxNumero FROM Albaranes", myConn)
            ' The connection is opened only if closed, and is closed again below whether or not
            ' the queries succeed.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            oNumAlb = iComm.ExecuteScalar
            iComm.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Albaranes"
            ' The last saved date becomes the new note's date; ValCDate is given dateEjer as the
            ' alternative value.
            oDat = ValCDate(iComm.ExecuteScalar, "E", dateEjer)
            oNumAlb += 1
        Catch ex As Exception
            oNumAlb = 1
            oDat = dateEjer
        End Try

        If myConn.State = ConnectionState.Open Then myConn.Close()

        txtNumAlb.Text = Format(oNumAlb, "00000")
        txtFechaAlb.Text = oDat
        txtCliCodigo.Text = ""
        txtCliNombre.Text = ""
        txtCliDireccion.Text = ""
        txtCliNIF.Text = ""
        txtObservCliente.Text = ""
        txtObservAlbaranInt.Text = ""
        txtObservAlbaranImp.Text = ""
        txtObservFactura.Text = ""

        ' Alb_Id, numero y FraNum a 0: albaran sin guardar y sin facturar
        mregAlb = New datAlb
        ' A new datCli leaves Cl_Id at its default value, which GuardarAlbaran takes as "no client
        ' selected".
        mregCli = New datCli
        ' Regime 1 is neither the recargo regime (2) nor the exempt one (3), so Recalcular adds no
        ' recargo and lines keep their product's IVA.
        mregAlb.RIva_Id = 1
        mregAlb.FP_Id = regFPdef.FP_Id
        txtFP.Text = regFPdef.Nombre

        dgvDetalles.Rows.Clear()
        ' Ten blank lines numbered 1..10, each with Doc "T". CellBeginEdit adds another when the
        ' last one is edited.
        dgvDetalles.RowCount = 10
        For Each oRow As DataGridViewRow In dgvDetalles.Rows
            oRow.Cells("LineaAlb").Value = oRow.Index + 1
            oRow.Cells("Doc").Value = "T"
        Next

        ' On an empty grid this zeroes all three totals and empties the IVA breakdown.
        Recalcular()
        lblNumFra.Text = ""
        ' New notes are editable; AbrirAlbaran disables Panel1 for notes already invoiced.
        Panel1.Enabled = True
        TabControl1.SelectedIndex = 0
        mFichaChange = False

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Loads by Numero rather than Alb_Id, in this order: header, payment method, client, lines,
    ''' then totals, which need RIva_Id from the header. The panels therefore show a consistent note
    ''' only after the whole sequence has run.
    ''' </summary>
    Private Sub AbrirAlbaran(ByVal numAlbaran As Long)
        Dim sql As String
        Dim myData As MySqlDataAdapter
        Dim myDSet As New DataSet
        Dim ii As Integer

        Try
            Me.Cursor = Cursors.WaitCursor

            myData = New MySqlDataAdapter("SELECT * FROM Albaranes WHERE Numero = @Numero", myConn)
            myData.SelectCommand.Parameters.AddWithValue("@Numero", numAlbaran)
            myData.Fill(myDSet, "Albaranes")

            ' If no note has that number, the fields stay as they were and only the change flag is
            ' cleared at Salir.
            If myDSet.Tables("Albaranes").Rows.Count = 0 Then GoTo Salir

            With myDSet.Tables("Albaranes").Rows(0)
                mregAlb.Alb_Id = .Item("Alb_Id")
                mregAlb.numero = .Item("Numero")
                mregAlb.fecha = .Item("Fecha")
                mregAlb.Cl_Id = .Item("Cl_Id")
                mregAlb.FP_Id = .Item("FP_Id")
                mregAlb.RIva_Id = .Item("RIva_Id")
                mregAlb.FraNum = ValCDbl(.Item("FraNum"))
                mregAlb.ObservAlb = ValString(.Item("ObservAlb"), 0, "")
                mregAlb.ObservAlbImpr = ValString(.Item("ObservAlbImpr"), 0, "")
                mregAlb.ObservFra = ValString(.Item("ObservFra"), 0, "")
            End With

            txtNumAlb.Text = Format(mregAlb.numero, "00000")
            txtFechaAlb.Text = mregAlb.fecha
            txtObservAlbaranInt.Text = mregAlb.ObservAlb
            txtObservAlbaranImp.Text = mregAlb.ObservAlbImpr
            txtObservFactura.Text = mregAlb.ObservFra

            ' If the stored payment method is gone, LeerFP shows the default and puts its Id in
            ' mregAlb, so the next save stores the default.
            LeerFP(mregAlb.FP_Id)

            myData = New MySqlDataAdapter("SELECT * FROM Clientes WHERE Cl_Id = @Cl_Id", myConn)
            myData.SelectCommand.Parameters.AddWithValue("@Cl_Id", mregAlb.Cl_Id)
            ' Each query fills a new table of the same DataSet, which is disposed once at Salir.
            myData.Fill(myDSet, "Clientes")

            mregCli = New datCli
            ' Only the fields shown are reread. The client's ObservAlb and ObservFra are not
            ' loaded, because the note keeps its own stored observations.
            With myDSet.Tables("Clientes").Rows(0)
                mregCli.Cl_Id = .Item("Cl_Id")
                mregCli.Codigo = .Item("Codigo")
                mregCli.Cuenta = ValString(.Item("Cuenta"), 0, "")
                mregCli.Direccion = ValString(.Item("Direccion"), 0, "")
                mregCli.NIF = ValString(.Item("NIF"), 0, "")
                mregCli.ObservInt = ValString(.Item("ObservInt"), 0, "")
            End With

            txtCliCodigo.Text = mregCli.Codigo
            txtCliNombre.Text = mregCli.Cuenta
            txtCliDireccion.Text = mregCli.Direccion
            txtCliNIF.Text = mregCli.NIF
            txtObservCliente.Text = mregCli.ObservInt

            ' Inner joins return a line only when its product, family and IVA rows all exist. That
            ' is why CellEndEdit gives text lines a product Id and an IVA Id too.
            sql = "SELECT Detalles.LineaAlb,Detalles.Doc,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe,Detalles.Iva_Id,Iva.Iva,Detalles.Fra_Id,Detalles.LineaFra"
            sql += " FROM Iva INNER JOIN"
            sql += " (Detalles INNER JOIN"
            sql += " (Productos INNER JOIN Familias"
            sql += " ON Productos.Fam_Id = Familias.Fam_Id)"
            sql += " ON Detalles.Prod_Id = Productos.Prod_Id)"
            sql += " ON Iva.Iva_Id = Detalles.Iva_Id"
            sql += " WHERE Detalles.Alb_Id = @Alb_Id"
            sql += " ORDER BY Detalles.LineaAlb"
            myData = New MySqlDataAdapter(sql, myConn)
            myData.SelectCommand.Parameters.AddWithValue("@Alb_Id", mregAlb.Alb_Id)
            myData.Fill(myDSet, "coDetalles")

            dgvDetalles.Rows.Clear()
            dgvDetalles.RowCount = myDSet.Tables("coDetalles").Rows.Count

            ii = 0
            For Each iRow As DataRow In myDSet.Tables("coDetalles").Rows
                ' LineaAlb is shown as the position in the ORDER BY result plus one, not the
                ' stored value, so gaps in stored numbers close up on screen.
                dgvDetalles.Item("LineaAlb", ii).Value = ii + 1
                dgvDetalles.Item("Doc", ii).Value = iRow.Item("Doc")
                dgvDetalles.Item("Fam_Id", ii).Value = iRow.Item("Fam_Id")
                dgvDetalles.Item("Fam", ii).Value = iRow.Item("Nombre")
                dgvDetalles.Item("Prod_Id", ii).Value = iRow.Item("Prod_Id")
                dgvDetalles.Item("Codigo", ii).Value = iRow.Item("Codigo")
                dgvDetalles.Item("Concepto", ii).Value = iRow.Item("Concepto")
                dgvDetalles.Item("LineaFra", ii).Value = iRow.Item("LineaFra")
                dgvDetalles.Item("Fra_Id", ii).Value = iRow.Item("Fra_Id")
                ' Las lineas de texto no llevan unidades, precio ni Iva
                If iRow.Item("Nombre") <> "TEXT" Then
                    dgvDetalles.Item("Unidades", ii).Value = iRow.Item("Unidades")
                    dgvDetalles.Item("Precio", ii).Value = iRow.Item("Precio")
                    dgvDetalles.Item("Dto", ii).Value = iRow.Item("Dto")
                    dgvDetalles.Item("Importe", ii).Value = iRow.Item("Importe")
                    dgvDetalles.Item("Iva_Id", ii).Value = iRow.Item("Iva_Id")
                    dgvDetalles.Item("Iva", ii).Value = iRow.Item("Iva")
                End If
                ii += 1
            Next

            ' Recalcular uses the RIva_Id just loaded, so recargo applies only if the stored note
            ' is in regime 2.
            Recalcular()

            ' Un albaran facturado no cambia de numero, fecha ni cliente: la factura y su linea
            ' "Albaran n de fecha" dependen de ellos.
            If mregAlb.FraNum > 0 Then
                lblNumFra.Text = "Facturado en la Factura Nº " & mregAlb.FraNum.ToString
            Else
                lblNumFra.Text = ""
            End If
            Panel1.Enabled = (mregAlb.FraNum = 0)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

Salir:
        Me.Cursor = Cursors.Default
        myDSet.Dispose()
        ' Reached after a successful load, a missing number or an error, so in every case the note
        ' counts as unchanged.
        mFichaChange = False

    End Sub

    ''' <summary>
    ''' Guarda cabecera y lineas en una transaccion. Devuelve True si se ha guardado.
    ''' </summary>
    Private Function GuardarAlbaran() As Boolean
        ' Flow: validate the input, normalise IVA for exempt notes, then within one transaction
        ' check the number, write the header, read back Alb_Id, sync the lines and commit. Every
        ' early exit leaves the result False. If the note is invoiced, its invoice is updated only
        ' after the connection is closed.
        Dim mNumero As Long
        Dim myAdp As MySqlDataAdapter
        Dim myAdpDet As MySqlDataAdapter
        Dim myCBd As MySqlCommandBuilder
        Dim myCBdDet As MySqlCommandBuilder
        Dim myDS As New DataSet
        Dim myDR As DataRow
        Dim myTrans As MySqlTransaction
        Dim myCommand As MySqlCommand
        Dim i As Integer
        Dim j As Integer
        Dim wRowsR As Integer

        ' The number comes from the text box, so "00042" gives 42 and the user may renumber a
        ' note.
        mNumero = ValCDbl(txtNumAlb.Text)

        If mNumero < 1 Then
            MsgBox("Número de albaran no válido.")
            Exit Function
        End If

        ' A client never chosen leaves Cl_Id at its default value; the same applies to FP_Id.
        If mregCli.Cl_Id = Nothing Then
            MsgBox("No hay Cliente seleccionado.")
            Exit Function
        ElseIf mregAlb.FP_Id = Nothing Then
            MsgBox("No hay Forma de Pago seleccionada.")
            Exit Function
        End If

        ' Exento: todas las lineas con el Iva por defecto
        If mregAlb.RIva_Id = 3 Then
            ' Only lines that have an IVA type are rewritten, so empty rows keep no Iva_Id.
            ' Recalcular then recomputes the totals with the default rate.
            For i = 0 To dgvDetalles.RowCount - 1
                If ValCDbl(dgvDetalles.Item("Iva_Id", i).Value) > 0 Then
                    dgvDetalles.Item("Iva_Id", i).Value = regIvadef.Iva_Id
                    dgvDetalles.Item("Iva", i).Value = regIvadef.Iva
                End If
            Next i
            Recalcular()
        End If

        Try
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            ' Every command below is given myTrans, so header and lines are committed together or
            ' not at all.
            myTrans = myConn.BeginTransaction

            ' El Numero no puede estar en otro albaran: las rutinas buscan el albaran por su Numero.
            myCommand = New MySqlCommand("SELECT count(Alb_Id) FROM Albaranes WHERE Numero = @Numero AND Alb_Id <> @Alb_Id", myConn, myTrans)
            myCommand.Parameters.AddWithValue("@Numero", mNumero)
            myCommand.Parameters.AddWithValue("@Alb_Id", mregAlb.Alb_Id)
            If CLng(myCommand.ExecuteScalar) > 0 Then
                MsgBox("No se pueden Grabar los datos." & vbNewLine & vbNewLine & _
                "Ya existe un Albaran con ese Numero.")
                myTrans.Rollback()
                GoTo salir
            End If

            myAdp = New MySqlDataAdapter("SELECT * FROM Albaranes WHERE Alb_Id = @Alb_Id", myConn)
            myAdp.SelectCommand.Parameters.AddWithValue("@Alb_Id", mregAlb.Alb_Id)
            myAdp.SelectCommand.Transaction = myTrans
            ' The builder derives INSERT and UPDATE from the SELECT, but the generated commands do
            ' not share the select's transaction, so it is set on each one.
            myCBd = New MySqlCommandBuilder(myAdp)
            myAdp.UpdateCommand = myCBd.GetUpdateCommand
            myAdp.InsertCommand = myCBd.GetInsertCommand
            myAdp.UpdateCommand.Transaction = myTrans
            myAdp.InsertCommand.Transaction = myTrans
            ' FillSchema loads the column definitions before Fill, so NewRow has the table's
            ' columns and the builder can match the row by its key.
            myAdp.FillSchema(myDS, SchemaType.Source, "Albaranes")
            myAdp.Fill(myDS, "Albaranes")

            ' Un albaran nuevo sale sin marcar, sin imprimir y sin facturar
            If myDS.Tables("Albaranes").Rows.Count = 0 Then
                myDR = myDS.Tables("Albaranes").NewRow
                myDR("Sel") = False
                myDR("Impr") = False
                myDR("FraNum") = 0
            Else
                myDR = myDS.Tables("Albaranes").Rows(0)
            End If
            myDR("Numero") = mNumero
            ' The date is normalised and kept in mregAlb, because FacturarAlbaran below receives
            ' mregAlb.fecha.
            mregAlb.fecha = ValCDate(txtFechaAlb.Text, "E", dateEjer)
            myDR("Fecha") = mregAlb.fecha
            myDR("Cl_Id") = mregCli.Cl_Id
            myDR("Base") = tBase
            ' Lines can mix IVA rates, so the header stores rate 0 and only the total quota.
            myDR("IVA") = 0
            myDR("CuotaIVA") = tIva
            myDR("Importe") = tImporte
            myDR("ObservAlb") = ValString(txtObservAlbaranInt.Text, 255, "")
            myDR("ObservAlbImpr") = ValString(txtObservAlbaranImp.Text, 255, "")
            myDR("ObservFra") = ValString(txtObservFactura.Text, 255, "")
            myDR("FP_Id") = mregAlb.FP_Id
            myDR("RIva_Id") = mregAlb.RIva_Id
            ' Only a new, detached row has to be added. An existing row is already in the table
            ' and was changed in place.
            If myDR.RowState = DataRowState.Detached Then myDS.Tables("Albaranes").Rows.Add(myDR)
            myAdp.Update(myDS, "Albaranes")

            ' Reading Alb_Id back by Numero gives the generated Id of a new note as well as the Id
            ' of an existing one. This relies on the duplicate check above.
            myCommand = New MySqlCommand("SELECT Alb_Id FROM Albaranes WHERE Numero = @Numero", myConn, myTrans)
            myCommand.Parameters.AddWithValue("@Numero", mNumero)
            mregAlb.Alb_Id = myCommand.ExecuteScalar

            myAdpDet = New MySqlDataAdapter("SELECT * FROM Detalles WHERE Alb_Id = @Alb_Id ORDER BY LineaAlb", myConn)
            myAdpDet.SelectCommand.Parameters.AddWithValue("@Alb_Id", mregAlb.Alb_Id)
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

            ' Las lineas con Concepto pisan por orden las guardadas, las de mas se añaden y las
            ' guardadas que sobran se borran. LineaAlb queda 1..n.
            wRowsR = myDS.Tables("Detalles").Rows.Count
            j = 0
            For i = 0 To dgvDetalles.RowCount - 1
                If ValString(dgvDetalles.Item("Concepto", i).Value, 0, "") <> "" Then
                    If j < wRowsR Then
                        myDR = myDS.Tables("Detalles").Rows(j)
                    Else
                        myDR = myDS.Tables("Detalles").NewRow
                    End If
                    myDR("LineaAlb") = j + 1
                    myDR("Doc") = ValString(dgvDetalles.Item("Doc", i).Value, 1, "T")
                    myDR("Fam_Id") = ValCDbl(dgvDetalles.Item("Fam_Id", i).Value)
                    myDR("Prod_Id") = ValCDbl(dgvDetalles.Item("Prod_Id", i).Value)
                    myDR("Concepto") = ValString(dgvDetalles.Item("Concepto", i).Value, 50, "")
                    myDR("Unidades") = ValCDbl(dgvDetalles.Item("Unidades", i).Value)
                    myDR("Precio") = ValCDbl(dgvDetalles.Item("Precio", i).Value)
                    myDR("Dto") = ValCDbl(dgvDetalles.Item("Dto", i).Value)
                    myDR("Importe") = ValCDbl(dgvDetalles.Item("Importe", i).Value)
                    ' A line without an IVA type gets the default one, so it still joins the Iva
                    ' table when AbrirAlbaran reads it.
                    If ValCDbl(dgvDetalles.Item("Iva_Id", i).Value) = 0 Then
                        myDR("Iva_Id") = regIvadef.Iva_Id
                    Else
                        myDR("Iva_Id") = ValCDbl(dgvDetalles.Item("Iva_Id", i).Value)
                    End If
                    myDR("Alb_Id") = mregAlb.Alb_Id
                    ' Sin facturar, Fra_Id queda Null; facturado, FacturarAlbaran la pone al dia
                    myDR("Fra_Id") = ValField(dgvDetalles.Item("Fra_Id", i).Value, "Id", 0, DBNull.Value)
                    myDR("LineaFra") = ValCDbl(dgvDetalles.Item("LineaFra", i).Value)
                    If j >= wRowsR Then myDS.Tables("Detalles").Rows.Add(myDR)
                    j = j + 1
                End If
            Next
            ' Delete only marks the leftover rows; the Update below sends their DELETE statements
            ' along with the updates and inserts.
            For i = j To wRowsR - 1
                myDS.Tables("Detalles").Rows(i).Delete()
            Next
            myAdpDet.Update(myDS, "Detalles")

            myTrans.Commit()
            ' mregAlb.numero changes only after the commit, so the reopen in ToolStrip1 uses the
            ' number actually stored.
            mregAlb.numero = mNumero
            mFichaChange = False
            GuardarAlbaran = True

        Catch mEx As Exception
            ' Any failure inside the transaction undoes both header and lines, and the result
            ' stays False.
            If Not IsNothing(myTrans) Then myTrans.Rollback()
            MsgBox(mEx.Message)
        End Try
salir:
        If myConn.State = ConnectionState.Open Then myConn.Close()
        ' Disposal is wrapped in Try because the jump from the duplicate check arrives here before
        ' the adapters and builders exist.
        Try
            myDS.Dispose()
            myCBd.Dispose()
            myCBdDet.Dispose()
            myAdp.Dispose()
            myAdpDet.Dispose()
            myTrans.Dispose()
        Catch mEx5 As Exception
        End Try

        ' Un albaran facturado pone al dia su factura: lineas, totales y recibos.
        If GuardarAlbaran And mregAlb.FraNum > 0 Then
            ' This runs only after a successful save of an invoiced note, using the stored number
            ' and the normalised date.
            FacturarAlbaran(mregAlb.numero, mregAlb.FraNum, FechaFra.FechaAlbaran, mregAlb.fecha, False, False, True, False)
        End If
    End Function

    ''' <summary>
    ''' Totales y desglose de Iva de las lineas, como en Facturas (sin retencion ni vencimientos).
    ''' </summary>
    Private Sub Recalcular()
        ' LIva holds one entry per IVA type with rate, recargo rate and accumulators; each call
        ' zeroes the accumulators first. Each line's amount is rounded, its quota is computed and
        ' rounded, and both are added to its type. The totals are the rounded sums. For example,
        ' 100.00 at a 21% rate gives a quota of 21.00 and a total of 121.00.
        Dim Imp As Double, Iva As Double, Rec As Double
        Dim Iva_Id As Double
        Dim x As Integer

        tBase = 0
        tIva = 0

        For x = 0 To UBound(LIva)
            LIva(x).Base = 0
            LIva(x).cIva = 0
            LIva(x).cRec = 0
        Next

        For Each oRow As DataGridViewRow In dgvDetalles.Rows
            Imp = FormatNum(ValCDbl(oRow.Cells("Importe").Value), 2, True)
            Iva_Id = ValCDbl(oRow.Cells("Iva_Id").Value)
            Iva = 0

            For x = 0 To UBound(LIva)
                ' Lines with no IVA Id add to the base but not to any type or quota, as text lines
                ' with no amount do.
                If Iva_Id > 0 And Iva_Id = LIva(x).Iva_Id Then
                    Iva = FormatNum(Imp * LIva(x).Iva / 100, 2, True)
                    LIva(x).Base += Imp
                    LIva(x).cIva += Iva
                    ' Recargo de Equivalencia: a la cuota de la linea se suma solo su parte del recargo
                    If mregAlb.RIva_Id = 2 Then
                        Rec = LIva(x).cRec
                        LIva(x).cRec = FormatNum(LIva(x).cRec + Imp * LIva(x).Rec / 100, 2, True)
                        Iva += LIva(x).cRec - Rec
                    End If
                End If
            Next

            tBase += Imp
            tIva += Iva
        Next

        tBase = FormatNum(tBase, 2, True)
        tIva = FormatNum(tIva, 2, True)
        tImporte = FormatNum(tBase + tIva, 2, True)

        lblBaseImponible.Text = Format(tBase, "#,##0.00")
        lblIva.Text = Format(tIva, "#,##0.00")
        lblTotalAlb.Text = Format(tImporte, "#,##0.00")

        dgvIvas.Rows.Clear()
        For x = 0 To UBound(LIva)
            ' Only IVA types with a nonzero base appear in the breakdown grid.
            If LIva(x).Base <> 0 Then
                dgvIvas.Rows.Add(LIva(x).Base, LIva(x).Iva, LIva(x).cIva, LIva(x).Rec, LIva(x).cRec)
            End If
        Next
        dgvIvas.ClearSelection()

    End Sub

#Region " Operaciones Detalles "

    Private Sub dgvDetalles_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvDetalles.CellBeginEdit

        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            ' An empty family means no product or text was chosen yet, and the text family carries
            ' no amounts, so editing is cancelled for both.
            Case "Unidades", "Precio", "Dto"
                ' Las lineas de texto y las lineas sin familia no llevan unidades, precio ni dto.
                If dgvDetalles("Fam", e.RowIndex).Value = "TEXT" Or Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' Sin separador de miles mientras se edita
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    ' The value is rewritten without group separators, so the user edits a plain
                    ' number and CellEndEdit formats it again.
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = Format(ValCDbl(dgvDetalles(e.ColumnIndex, e.RowIndex).Value), "###0.00")
                End If
        End Select

        ' Editar la ultima fila añade otra.
        If e.RowIndex = dgvDetalles.RowCount - 1 Then
            ' User row adding is disabled, so this keeps a blank row at the bottom. The new row is
            ' numbered with the new row count and gets Doc "T".
            dgvDetalles.Rows.Add()
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("LineaAlb").Value = dgvDetalles.RowCount
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("Doc").Value = "T"
        End If

        mFichaChange = True
    End Sub

    Private Sub dgvDetalles_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetalles.CellEndEdit

        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Concepto"
                ' Un concepto escrito en una linea sin familia la hace linea de texto.
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" And Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" Then
                    dgvDetalles("Prod_Id", e.RowIndex).Value = 1
                    dgvDetalles("Codigo", e.RowIndex).Value = "TXT000000"
                    dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                    dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                    dgvDetalles("Iva_Id", e.RowIndex).Value = 1
                End If
            Case "Unidades", "Precio", "Dto"
                ' The typed value is reformatted with thousands separators, then the line amount
                ' and the totals are recomputed.
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = ValCDbl(dgvDetalles(e.ColumnIndex, e.RowIndex).Value).ToString("#,##0.00")
                End If
                CalcularImporte(e.RowIndex)
        End Select
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' Importe = unidades x precio redondeado, menos el dto, redondeado (como en Facturas).
    ''' </summary>
    Private Sub CalcularImporte(ByVal i As Integer)
        Dim imp As Double

        ' For example, 3 units at 12.50 give 37.50; a Dto of 10 then gives 33.75. A zero or
        ' negative Dto leaves the amount as the rounded product.
        imp = FormatNum(ValCDbl(dgvDetalles("Unidades", i).Value) * ValCDbl(dgvDetalles("Precio", i).Value), 2, True)
        If ValCDbl(dgvDetalles("Dto", i).Value) > 0 Then
            imp = imp - (imp * ValCDbl(dgvDetalles("Dto", i).Value) / 100)
        End If
        dgvDetalles("Importe", i).Value = FormatNum(imp, 2, True)

        ' Every change to a line amount also refreshes the totals and the IVA breakdown.
        Recalcular()
    End Sub

    ''' <summary>
    ''' Elige un producto para la fila actual (F3 o "Listado Productos").
    ''' </summary>
    Private Sub ElegirProducto()
        ' Works on the current row, so the row must be selected first; with no current row nothing
        ' opens.
        Dim i As Integer

        If IsNothing(dgvDetalles.CurrentRow) Then Exit Sub
        i = dgvDetalles.CurrentRow.Index

        frmFraFichaProductos.Tag = "Salir"
        frmFraFichaProductos.ShowDialog()

        If SelectItem Then
            SelectItem = False
            dgvDetalles("Doc", i).Value = "T"
            dgvDetalles("Fam_Id", i).Value = regProd.Fam_Id
            dgvDetalles("Fam", i).Value = regProd.FNombre
            dgvDetalles("Prod_Id", i).Value = regProd.Prod_Id
            dgvDetalles("Codigo", i).Value = regProd.Codigo
            dgvDetalles("Concepto", i).Value = regProd.Nombre
            ' Un producto "TEXT" solo pone el concepto
            If regProd.FNombre <> "TEXT" Then
                dgvDetalles("Unidades", i).Value = regProd.Unidades
                dgvDetalles("Precio", i).Value = regProd.Precio
                dgvDetalles("Dto", i).Value = regProd.Dto
                ' An exempt note (regime 3) always uses the default IVA, matching what
                ' GuardarAlbaran enforces when saving.
                If mregAlb.RIva_Id = 3 Then
                    dgvDetalles("Iva_Id", i).Value = regIvadef.Iva_Id
                    dgvDetalles("Iva", i).Value = regIvadef.Iva
                Else
                    dgvDetalles("Iva_Id", i).Value = regProd.Iva_Id
                    dgvDetalles("Iva", i).Value = regProd.Iva
                End If
                CalcularImporte(i)
            End If
            ' Focus moves to Unidades so the quantity can be typed right after choosing.
            dgvDetalles.CurrentCell = dgvDetalles("Unidades", i)
            mFichaChange = True
        End If
    End Sub

    Private Sub dgvDetalles_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvDetalles.KeyDown

        ' F3 opens the product list from any cell. Delete empties the current cell unless it is
        ' read-only, so Importe and the other computed columns keep their values.
        If e.KeyCode = Keys.F3 Then
            ElegirProducto()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Delete And Not IsNothing(dgvDetalles.CurrentCell) Then
            If Not dgvDetalles.CurrentCell.ReadOnly Then dgvDetalles.CurrentCell.Value = ""
            mFichaChange = True
        End If

    End Sub

    Private Sub dgvDetalles_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvDetalles.EditingControlShowing
        ' The grid reuses one editing control per column type, so handlers are added on each edit
        ' and removed on Leave; otherwise each edit would add another copy.
        currentEditor = e.Control
        ' El control de edicion se reutiliza: se quita el manejador al salir de la celda.
        AddHandler currentEditor.KeyPress, AddressOf currentEditor_KeyPress
        AddHandler currentEditor.Leave, AddressOf EliminarHandlers
    End Sub

    Private Sub currentEditor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        ' Backspace is always let through, whatever the column.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub

        Select Case dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name
            Case "Doc"
                ' A = solo albaran, F = solo factura, T = los dos; solo las lineas "TEXT" lo cambian.
                If "AaFfTt".IndexOf(e.KeyChar) >= 0 Then
                    If dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value = "TEXT" Then
                        currentEditor.Text = e.KeyChar.ToString.ToUpper
                    Else
                        currentEditor.Text = "T"
                    End If
                End If
                e.Handled = True
                dgvDetalles.EndEdit()
            Case "Concepto"
                ' The 50-character limit matches the truncation of Concepto at save time.
                If currentEditor.Text.Length >= 50 Then e.Handled = True
            Case "Unidades", "Precio"
                ' Unidades and Precio accept a minus sign for negative values; Dto accepts only
                ' digits and separators.
                If Not "-1234567890.,".Contains(e.KeyChar) Then e.Handled = True
            Case "Dto"
                If Not "1234567890.,".Contains(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub EliminarHandlers(ByVal sender As Object, ByVal e As EventArgs)
        ' Both handlers are removed from the control that lost focus, leaving it ready for the
        ' next cell.
        RemoveHandler CType(sender, Control).KeyPress, AddressOf currentEditor_KeyPress
        RemoveHandler CType(sender, Control).Leave, AddressOf EliminarHandlers
    End Sub

    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        Dim ls As String = e.ClickedItem.Text

        ' Adding a row needs no current row; every other action below does and exits without one.
        If ls = "Añadir Fila" Then
            dgvDetalles.Rows.Add()
        ElseIf IsNothing(dgvDetalles.CurrentRow) Then
            Exit Sub
        ElseIf ls = "Insertar Fila" Then
            dgvDetalles.Rows.Insert(dgvDetalles.CurrentRow.Index, 1)
        ElseIf ls = "Borrar Fila" Then
            For Each dv As DataGridViewCell In dgvDetalles.CurrentRow.Cells
                ' Clearing keeps the line number and Doc, so the row stays in place as a blank
                ' line.
                If dgvDetalles.Columns(dv.ColumnIndex).Name <> "LineaAlb" And dgvDetalles.Columns(dv.ColumnIndex).Name <> "Doc" Then
                    dv.Value = ""
                End If
            Next
            Recalcular()
        ElseIf ls = "Eliminar Fila" Then
            ' La ultima fila no se quita, solo se borra.
            If dgvDetalles.Rows.Count > 1 Then
                dgvDetalles.Rows.Remove(dgvDetalles.CurrentRow)
                Recalcular()
            End If
        ElseIf ls = "Listado Productos" Then
            ElegirProducto()
        End If

        ' Numeracion 1..n en el orden de la rejilla; las filas sin Doc son "T".
        For Each dvr As DataGridViewRow In dgvDetalles.Rows
            dvr.Cells("LineaAlb").Value = dvr.Index + 1
            If ValString(dvr.Cells("Doc").Value, 0, "") = "" Then dvr.Cells("Doc").Value = "T"
        Next

        mFichaChange = True
        dgvDetalles.Focus()

    End Sub

#End Region

    Private Sub txtNumAlb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumAlb.KeyPress
        ' The flag is set even for rejected keys; only digits and backspace reach the box, so the
        ' number stays numeric for GuardarAlbaran.
        mFichaChange = True
        If e.KeyChar <> Convert.ToChar(Keys.Back) And "1234567890".IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub

    Private Sub txtFechaAlb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaAlb.KeyPress
        mFichaChange = True
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            ' Enter normalises the typed date through ValCDate, with today's date as the
            ' alternative, and consumes the key.
            txtFechaAlb.Text = ValCDate(txtFechaAlb.Text, "e", Now.Date)
            e.Handled = True
        ElseIf e.KeyChar <> Convert.ToChar(Keys.Back) And "1234567890/".IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtFechaAlb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaAlb.LostFocus
        ' The same normalisation runs on leaving the box, so the date is normalised even without
        ' Enter.
        txtFechaAlb.Text = ValCDate(txtFechaAlb.Text, "e", Now.Date)
    End Sub

    Private Sub txtObserv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservAlbaranInt.KeyPress, txtObservAlbaranImp.KeyPress, txtObservFactura.KeyPress
        ' These boxes have no key filtering; any key only marks the note as changed.
        mFichaChange = True
    End Sub

End Class

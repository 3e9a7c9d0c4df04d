Imports MySql.Data.MySqlClient

''' <summary>
''' Pick list opened with ShowDialog by the list buttons and the F3 keys of the other windows. The
''' caller sets Listado (and, for "Albaranes", may set QryDs) and after the dialog reads SelectItem
''' and the reg* global of that list. A pick fills the global and sets SelectItem. Escape, Cancelar
''' or closing the window leaves SelectItem False.
''' </summary>
Public Class frmFraListados

    ''' <summary>
    ''' Both Select Case blocks key on this name: the one in Load picks the title, query and
    ''' columns, and the one in Aceptar picks which reg* global to fill. A new list needs a Case in
    ''' each, spelled the same. A name with no Case leaves the query empty and the grid without
    ''' columns.
    ''' </summary>
    Public Listado As String
    ''' <summary>
    ''' Query that replaces the "Albaranes" list for one showing, then is cleared.
    ''' </summary>
    Public QryDs As String
    ''' <summary>
    ''' Holds the one table "Listado" that Load fills. Aceptar reads the picked row from that
    ''' table's DefaultView.
    ''' </summary>
    Private dsBase As DataSet
    ''' <summary>
    ''' Used only by the single Fill in Load. No update commands are set, because the list is
    ''' read-only.
    ''' </summary>
    Private daListado As MySqlDataAdapter
    ''' <summary>
    ''' Aceptar sets this before its first Dato call. Dato reads it without checking, so it must not
    ''' be called before Aceptar has set it.
    ''' </summary>
    Private mRow As DataRow

#Region " Form "

    ''' <summary>
    ''' The form is disposed, so the next call gets a new default instance and a fresh list.
    ''' </summary>
    Private Sub frmFraListados_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub frmFraListados_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stays empty when Listado matches no Case below.
        Dim sqlSelect As String = ""

        ' A list closed without a pick must not read as a pick of the last record.
        SelectItem = False

        ' The grid shows only the columns named here, in this order. Each grid column is named
        ' as the table column it shows. Mono does not honour DisplayIndex, so the columns are
        ' added rather than generated and reordered.
        dgvListado.AutoGenerateColumns = False
        ' Each Case must match a Case in Aceptar character for character. For example, "Campañas"
        ' with the ñ reads table CFra and fills regCFra.
        Select Case Listado
            Case "Clientes"
                Me.Text = "Listado de Clientes"
                ' SELECT * brings every column of the table, so Aceptar can copy all of them into
                ' regCli even though the grid shows four.
                sqlSelect = "SELECT * FROM Clientes ORDER BY Codigo"
                VerColumna("Codigo", "Código", 80)
                VerColumna("Cuenta", "Nombre", 250)
                VerColumna("Poblacion", "Población", 130)
                VerColumna("NIF", "NIF", 90)
            Case "Facturas"
                Me.Text = "Listado de Facturas"
                ' The INNER JOIN drops any invoice whose Cl_Id has no matching client.
                ' Clientes.Cuenta arrives as a column named Cuenta, which the Cliente grid column
                ' binds to.
                sqlSelect = "SELECT Facturas.*, Clientes.Cuenta FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id ORDER BY Facturas.Numero"
                VerColumna("Numero", "Factura Nº", 80)
                VerColumna("Fecha", "Fecha", 80)
                VerColumna("Cuenta", "Cliente", 250)
                VerColumna("Importe", "Importe", 90)
            Case "Albaranes"
                Me.Text = "Listado de Albaranes"
                sqlSelect = "SELECT Albaranes.*, Clientes.Cuenta FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id ORDER BY Albaranes.Numero"
                ' The replacement text takes the place of the whole statement, ORDER BY included.
                ' Aceptar copies whichever of the regAlb columns it returns and leaves the rest
                ' empty through Dato.
                If QryDs <> "" Then sqlSelect = QryDs
                VerColumna("Numero", "Albaran Nº", 80)
                VerColumna("Fecha", "Fecha", 80)
                VerColumna("Cuenta", "Cliente", 220)
                VerColumna("Importe", "Importe", 90)
                VerColumna("FraNum", "Factura Nº", 80)
            Case "FP"
                Me.Text = "Listado de Formas de Pago"
                ' With no ORDER BY, the query does not fix the row order.
                sqlSelect = "SELECT * FROM FP"
                VerColumna("Nombre", "Forma de Pago", 250)
                VerColumna("Plazos", "Plazos", 60)
                VerColumna("PDias", "Días 1er Plazo", 90)
                VerColumna("MDias", "Días entre Plazos", 100)
            Case "Familias"
                Me.Text = "Listado de Familias"
                sqlSelect = "SELECT * FROM Familias ORDER BY Nombre"
                VerColumna("Nombre", "Familia", 250)
                VerColumna("Nemo", "Nemo", 80)
            Case "Productos"
                Me.Text = "Listado de Productos"
                ' Both LEFT JOINs keep products that have no family or no Iva row; for those
                ' products FNombre, FNemo and Iva come back null. The aliases keep the family's
                ' Nombre and Nemo apart from Productos.Nombre; the Familia grid column and regProd
                ' read these aliased names.
                sqlSelect = "SELECT Productos.*, Familias.Nombre AS FNombre, Familias.Nemo AS FNemo, Iva.Iva FROM (Productos LEFT JOIN Familias ON Productos.Fam_Id = Familias.Fam_Id) LEFT JOIN Iva ON Productos.Iva_Id = Iva.Iva_Id ORDER BY Productos.Codigo"
                VerColumna("Codigo", "Código", 80)
                VerColumna("Nombre", "Producto", 250)
                VerColumna("Precio", "Precio", 80)
                VerColumna("FNombre", "Familia", 140)
            Case "RIva"
                Me.Text = "Listado de Regímenes de Iva"
                sqlSelect = "SELECT * FROM RIva"
                VerColumna("Nombre", "Régimen de Iva", 250)
            Case "EstRec"
                Me.Text = "Listado de Estados del Recibo"
                sqlSelect = "SELECT * FROM EstRec"
                VerColumna("Nombre", "Estado del Recibo", 250)
            Case "CtaBanco"
                Me.Text = "Listado de Cuentas Bancarias"
                sqlSelect = "SELECT * FROM CtaBanco"
                VerColumna("Banco", "Banco", 150)
                VerColumna("BIC", "BIC", 100)
                VerColumna("IBAN", "IBAN", 220)
                VerColumna("SufijoRecibos", "Sufijo", 60)
            Case "Campañas"
                Me.Text = "Listado de Campañas"
                sqlSelect = "SELECT * FROM CFra"
                VerColumna("Nombre", "Campaña", 300)
                VerColumna("Doc", "Doc", 50)
        End Select
        ' Cleared for every list, not only Albaranes, once sqlSelect has taken its text.
        QryDs = ""

        ' If the query fails, its message is shown and the grid keeps no data source, but the
        ' window still opens.
        Try
            ' Fill opens myConn when it is closed and closes it again.
            daListado = New MySqlDataAdapter(sqlSelect, myConn)
            dsBase = New DataSet
            daListado.Fill(dsBase, "Listado")
            ' Binding to the DefaultView means a header sort reorders the view and not the table.
            ' Aceptar relies on this when it maps the grid row back to a row.
            dgvListado.DataSource = dsBase.Tables("Listado").DefaultView
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one bound text column at the right end of the grid, so the call order sets the column
    ''' order. Name and DataPropertyName are both the table column name, and the width is in pixels.
    ''' For example, VerColumna("Cuenta", "Nombre", 250) shows Clientes.Cuenta under the header
    ''' "Nombre", 250 pixels wide.
    ''' </summary>
    Private Sub VerColumna(ByVal nombre As String, ByVal titulo As String, ByVal ancho As Integer)
        Dim col As New DataGridViewTextBoxColumn

        col.Name = nombre
        col.DataPropertyName = nombre
        col.HeaderText = titulo
        col.Width = ancho
        dgvListado.Columns.Add(col)
    End Sub

#End Region

#Region " DataGrid - Botones "

    Private Sub dgvListado_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvListado.CellDoubleClick
        ' A double-click on a column header sorts and picks nothing.
        If e.RowIndex >= 0 Then Aceptar()
    End Sub

    ''' <summary>
    ''' Enter picks the current row and Escape closes with no pick. Other keys reach the grid as
    ''' usual.
    ''' </summary>
    Private Sub dgvListado_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvListado.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Marking the key handled stops the grid from also acting on Enter before Aceptar
            ' reads the current row.
            e.Handled = True
            Aceptar()
        End If
        ' Like Cancelar, this sets SelectItem False before Close, so the caller sees no pick.
        If e.KeyCode = Keys.Escape Then
            SelectItem = False
            Close()
        End If
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Aceptar()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        SelectItem = False
        Me.Close()
    End Sub

#End Region

#Region " Aceptar "

    ''' <summary>
    ''' Copies the current row into the reg* global of the list, sets SelectItem and closes.
    ''' </summary>
    Private Sub Aceptar()
        ' With no current row, for example an empty list, nothing is picked, SelectItem keeps its
        ' value and the dialog stays open.
        If IsNothing(dgvListado.CurrentRow) Then Exit Sub
        ' The grid shows the DefaultView, so a grid row index is a view index, also after a sort.
        mRow = dsBase.Tables("Listado").DefaultView(dgvListado.CurrentRow.Index).Row

        ' Only the global of this list is written. The other reg* globals keep whatever values
        ' they held before.
        Select Case Listado
            Case "Clientes"
                ' Every list copies its values the same way: ValCDbl for ids and numbers,
                ' ValString for text, and ValField for dates and booleans. ValField is given the
                ' type name and dateEjer or False as the last argument. Each raw value comes
                ' through Dato.
                regCli.Cl_Id = ValCDbl(Dato("Cl_Id"))
                regCli.Codigo = ValString(Dato("Codigo"), 0, "")
                regCli.Cuenta = ValString(Dato("Cuenta"), 0, "")
                regCli.Nombre = ValString(Dato("Nombre"), 0, "")
                regCli.Apellido1 = ValString(Dato("Apellido1"), 0, "")
                regCli.Apellido2 = ValString(Dato("Apellido2"), 0, "")
                regCli.Direccion = ValString(Dato("Direccion"), 0, "")
                regCli.CodPostal = ValString(Dato("CodPostal"), 0, "")
                regCli.Poblacion = ValString(Dato("Poblacion"), 0, "")
                regCli.Provincia = ValString(Dato("Provincia"), 0, "")
                regCli.NIF = ValString(Dato("NIF"), 0, "")
                regCli.Telefono1 = ValString(Dato("Telefono1"), 0, "")
                regCli.Telefono2 = ValString(Dato("Telefono2"), 0, "")
                regCli.WWW = ValString(Dato("WWW"), 0, "")
                regCli.Email = ValString(Dato("Email"), 0, "")
                regCli.Banco = ValString(Dato("Banco"), 0, "")
                regCli.BIC = ValString(Dato("BIC"), 0, "")
                regCli.IBAN = ValString(Dato("IBAN"), 0, "")
                regCli.MandatoRef = ValString(Dato("MandatoRef"), 0, "")
                regCli.MandatoFecha = ValField(Dato("MandatoFecha"), "Date", 0, dateEjer)
                regCli.FP_Id = ValCDbl(Dato("FP_Id"))
                regCli.RIva_Id = ValCDbl(Dato("RIva_Id"))
                regCli.CoIng_Id = ValCDbl(Dato("CoIng_Id"))
                regCli.dtCom = ValCDbl(Dato("dtCom"))
                regCli.ImpAlbValor = ValField(Dato("ImpAlbValor"), "Boolean", 0, False)
                regCli.NCopAlb = ValCDbl(Dato("NCopAlb"))
                regCli.NCopFra = ValCDbl(Dato("NCopFra"))
                regCli.CliAsJuridica = ValField(Dato("CliAsJuridica"), "Boolean", 0, False)
                regCli.ObservInt = ValString(Dato("ObservInt"), 0, "")
                regCli.ObservAlb = ValString(Dato("ObservAlb"), 0, "")
                regCli.ObservFra = ValString(Dato("ObservFra"), 0, "")
            Case "Facturas"
                regFra.Fra_Id = ValCDbl(Dato("Fra_Id"))
                ' Clientes.Cuenta is in this row for the grid, but regFra takes only the invoice's
                ' own columns and Cl_Id.
                regFra.numero = ValCDbl(Dato("Numero"))
                regFra.fecha = ValField(Dato("Fecha"), "Date", 0, dateEjer)
                regFra.Cl_Id = ValCDbl(Dato("Cl_Id"))
                regFra.base = ValCDbl(Dato("Base"))
                regFra.Iva = ValCDbl(Dato("IVA"))
                regFra.CuotaIVA = ValCDbl(Dato("CuotaIVA"))
                regFra.Ret = ValCDbl(Dato("Ret"))
                regFra.ImpRet = ValCDbl(Dato("ImpRet"))
                regFra.Importe = ValCDbl(Dato("Importe"))
                regFra.ObservFra = ValString(Dato("ObservFra"), 0, "")
                regFra.ObservFraImpr = ValString(Dato("ObservFraImpr"), 0, "")
                regFra.Sel = ValString(Dato("Sel"), 0, "")
                regFra.Impr = ValString(Dato("Impr"), 0, "")
                regFra.FP_Id = ValCDbl(Dato("FP_Id"))
                regFra.RIva_Id = ValCDbl(Dato("RIva_Id"))
            Case "Albaranes"
                regAlb.Alb_Id = ValCDbl(Dato("Alb_Id"))
                regAlb.numero = ValCDbl(Dato("Numero"))
                regAlb.fecha = ValField(Dato("Fecha"), "Date", 0, dateEjer)
                regAlb.Cl_Id = ValCDbl(Dato("Cl_Id"))
                regAlb.base = ValCDbl(Dato("Base"))
                regAlb.Iva = ValCDbl(Dato("IVA"))
                regAlb.CuotaIVA = ValCDbl(Dato("CuotaIVA"))
                regAlb.Importe = ValCDbl(Dato("Importe"))
                regAlb.ObservAlb = ValString(Dato("ObservAlb"), 0, "")
                regAlb.ObservAlbImpr = ValString(Dato("ObservAlbImpr"), 0, "")
                regAlb.ObservFra = ValString(Dato("ObservFra"), 0, "")
                regAlb.Sel = ValString(Dato("Sel"), 0, "")
                regAlb.Impr = ValString(Dato("Impr"), 0, "")
                regAlb.FP_Id = ValCDbl(Dato("FP_Id"))
                regAlb.RIva_Id = ValCDbl(Dato("RIva_Id"))
                ' FraNum is shown in the Albaranes grid and copied here too, so the caller can see
                ' which invoice the delivery note belongs to.
                regAlb.FraNum = ValCDbl(Dato("FraNum"))
            Case "FP"
                regFP.FP_Id = ValCDbl(Dato("FP_Id"))
                regFP.Nombre = ValString(Dato("Nombre"), 0, "")
                regFP.Plazos = ValCDbl(Dato("Plazos"))
                regFP.PDias = ValCDbl(Dato("PDias"))
                regFP.MDias = ValCDbl(Dato("MDias"))
                regFP.DM = ValString(Dato("DM"), 0, "")
            Case "Familias"
                regFam.Fam_Id = ValCDbl(Dato("Fam_Id"))
                regFam.Nombre = ValString(Dato("Nombre"), 0, "")
                regFam.Nemo = ValString(Dato("Nemo"), 0, "")
            Case "Productos"
                regProd.Prod_Id = ValCDbl(Dato("Prod_Id"))
                regProd.Codigo = ValString(Dato("Codigo"), 0, "")
                regProd.Nombre = ValString(Dato("Nombre"), 0, "")
                regProd.Unidades = ValCDbl(Dato("Unidades"))
                regProd.Precio = ValCDbl(Dato("Precio"))
                regProd.Dto = ValCDbl(Dato("Dto"))
                regProd.Iva_Id = ValCDbl(Dato("Iva_Id"))
                ' Iva comes from the joined Iva table, not from Productos. It is null when the
                ' product's Iva_Id found no match in the LEFT JOIN.
                regProd.Iva = ValCDbl(Dato("Iva"))
                regProd.Fam_Id = ValCDbl(Dato("Fam_Id"))
                ' FNombre and FNemo are the aliases set in the Productos query. They are null when
                ' the product has no family.
                regProd.FNombre = ValString(Dato("FNombre"), 0, "")
                regProd.FNemo = ValString(Dato("FNemo"), 0, "")
            Case "RIva"
                regRIva.RIva_Id = ValCDbl(Dato("RIva_Id"))
                regRIva.Nombre = ValString(Dato("Nombre"), 0, "")
            Case "EstRec"
                regER.ER_Id = ValCDbl(Dato("ER_Id"))
                regER.Nombre = ValString(Dato("Nombre"), 0, "")
            Case "CtaBanco"
                regCtaBanco.CtaBanco_Id = ValCDbl(Dato("CtaBanco_Id"))
                regCtaBanco.Banco = ValString(Dato("Banco"), 0, "")
                regCtaBanco.BIC = ValString(Dato("BIC"), 0, "")
                regCtaBanco.IBAN = ValString(Dato("IBAN"), 0, "")
                regCtaBanco.SufijoRecibos = ValString(Dato("SufijoRecibos"), 0, "")
            Case "Campañas"
                regCFra.CFra_Id = ValCDbl(Dato("CFra_Id"))
                regCFra.Nombre = ValString(Dato("Nombre"), 0, "")
                regCFra.Doc = ValString(Dato("Doc"), 0, "")
        End Select

        ' Set only after the global is filled, so a caller that sees True reads a complete record.
        ' It is also set when Listado matched no Case here, with no global written.
        SelectItem = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Value of a column of the picked row. A column the list's query lacks (the QryDs of
    ''' frmFraFactura has no Observ*, Impr or RIva_Id) reads as DBNull, which gives an empty value.
    ''' </summary>
    Private Function Dato(ByVal campo As String) As Object
        ' Checking Contains first avoids the error the DataRow indexer raises for an unknown
        ' column name.
        If mRow.Table.Columns.Contains(campo) Then Return mRow(campo)
        Return DBNull.Value
    End Function

#End Region

End Class

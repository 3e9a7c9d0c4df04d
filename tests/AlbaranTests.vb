''' <summary>
''' Albaranes (frmFraAlbaran) y Facturar Albaranes (frmFraFacturarAlbaranes), y las reglas de
''' modSyroRex sobre albaranes: numeracion, FacturarAlbaran (totales y recibos) y QuitFacturarAlbaran.
''' </summary>
<Collection("Programa")>
Public Class AlbaranTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test and disposes it afterwards, so
    ''' Db.Cerrar runs after every test and closes its windows and the connection before the next
    ''' test starts.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>Conecta y deja Iva 21 % (Rec 5,2), dos productos, una FP de 2 plazos y dos clientes (el 2 con Recargo de Equivalencia).</summary>
    Private Sub Arrancar()
        ' Db.Arrancar rebuilds the database and starts the program connected, so the inserts below
        ' go into an empty schema.
        Db.Arrancar()
        Db.Exec("INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec, Bloq) VALUES (2, 'General', 21, 5.2, 0)")
        Db.Exec("INSERT INTO Familias (Fam_Id, Nombre, Bloq) VALUES (2, 'Ferreteria', 0)")
        ' These prices give simple totals. Tornillos cost 10,00 with no discount. Tuercas cost
        ' 2,50 less 10 %, which is 2,25 a unit. Both use Iva_Id 2.
        Db.Exec("INSERT INTO Productos (Prod_Id, Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES " &
                "(2, 'TOR000001', 'Tornillos', 1, 10, 0, 2, 2, 0), (3, 'TUE000001', 'Tuercas', 1, 2.5, 10, 2, 2, 0)")
        ' The invoice is paid in two parts. The recargo test expects due dates 30 and 60 days
        ' after the albaran date: the first comes PDias after it and the second MDias later.
        Db.Exec("INSERT INTO FP (FP_Id, Nombre, Plazos, PDias, MDias, DM, Bloq) VALUES (2, '30 y 60 dias', 2, 30, 30, 'D', 0)")
        ' Each array holds Cl_Id, Codigo, the name, FP_Id and RIva_Id. The name goes into both
        ' Cuenta and Nombre, and the surnames stay empty. Only client 2 has RIva_Id 2, which the
        ' tests show adds the 5,2 recargo to the 21 % Iva.
        For Each c In {New Object() {1, "CLI000001", "Ana Perez", 2, 1}, New Object() {2, "CLI000002", "Bar Luis", 2, 2}}
            Db.Exec("INSERT INTO Clientes (Cl_Id, Codigo, Cuenta, Nombre, Apellido1, Apellido2, Direccion, CodPostal, Poblacion, Provincia, NIF, " &
                    "Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN, MandatoRef, MandatoFecha, FP_Id, RIva_Id, CoIng_Id, dtCom, ImpAlbValor, " &
                    "NCopAlb, NCopFra, CliAsJuridica, ObservInt, ObservAlb, ObservFra) VALUES (@p0, @p1, @p2, @p2, '', '', 'Calle 1', '28001', " &
                    "'Madrid', 'Madrid', '12345678Z', '', '', '', '', '', '', '', '', '2024-01-01', @p3, @p4, 1, 0, 0, 1, 1, 1, '', 'obs alb', 'obs fra')", c)
        Next
        ' LIva se lee al conectar: se vuelve a leer con el Iva nuevo
        Ui.Run(Sub() AbrirBaseDatos())
    End Sub

    Private Function Ventana() As frmFraAlbaran
        Return Ui.Run(Function()
                          ' The menu click runs on the UI thread. The test relies on it showing
                          ' the default instance of frmFraAlbaran, which is returned here so the
                          ' test can drive that window.
                          Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactAlbaranes.PerformClick()
                          Return Global.MDIFra.My.MyProject.Forms.frmFraAlbaran
                      End Function)
    End Function

    ''' <summary>El cliente se elige en su ficha (Tag "Salir"): la fila del codigo y Aceptar.</summary>
    Private Sub ElegirCliente(ByVal codigo As String)
        ' The handler is only registered here and runs when the client card opens, so it must be
        ' set up before the button that opens the card is pressed. If no row matches, the current
        ' cell stays where the grid put it and Aceptar takes that row. With several matches, the
        ' last one wins.
        Ui.AlAbrir(Of frmFraFichaClientes)(Sub(f)
                                               For Each fila As DataGridViewRow In f.dgvList.Rows
                                                   If CStr(fila.Cells("Codigo").Value) = codigo Then f.dgvList.CurrentCell = fila.Cells("Codigo")
                                               Next
                                               Pulsar(f.ToolStrip1, "Aceptar")
                                           End Sub)
    End Sub

    ''' <summary>El producto se elige en su ficha (Tag "Salir"): la fila del nombre y Aceptar.</summary>
    Private Sub ElegirProducto(ByVal nombre As String)
        ' This works like ElegirCliente but matches on Nombre, with the same fallback to the
        ' grid's current row when no name matches.
        Ui.AlAbrir(Of frmFraFichaProductos)(Sub(f)
                                                For Each fila As DataGridViewRow In f.dgvList.Rows
                                                    If CStr(fila.Cells("Nombre").Value) = nombre Then f.dgvList.CurrentCell = fila.Cells("Nombre")
                                                Next
                                                Pulsar(f.ToolStrip1, "Aceptar")
                                            End Sub)
    End Sub

    ''' <summary>Elige un producto para la fila con "Listado Productos" y teclea sus unidades.</summary>
    Private Sub Linea(ByVal f As frmFraAlbaran, ByVal fila As Integer, ByVal producto As String, ByVal unidades As String)
        ' Order matters here. The product card handler is registered first. Then the Concepto cell
        ' of the row is made current, so the chosen product fills that row. Only then is Listado
        ' Productos pressed.
        ElegirProducto(producto)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", fila)
                   Pulsar(f.ToolStrip2, "Listado Productos")
               End Sub)
        ' Units are typed after the product so that the line amount is worked out from the
        ' product's price and discount.
        Teclear(f, "Unidades", fila, unidades)
    End Sub

    ''' <summary>Escribe en una celda de las lineas como el usuario: editar, escribir, salir.</summary>
    Private Sub Teclear(ByVal f As frmFraAlbaran, ByVal columna As String, ByVal fila As Integer, ByVal texto As String)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles(columna, fila)
                   ' BeginEdit(True) selects the cell text, so the new text replaces it. EndEdit
                   ' then commits it through the grid's edit events, which setting Value directly
                   ' would skip, so the form recalculates the line and the totals as it would for
                   ' a user.
                   f.dgvDetalles.BeginEdit(True)
                   f.dgvDetalles.EditingControl.Text = texto
                   f.dgvDetalles.EndEdit()
               End Sub)
    End Sub

    ''' <summary>Un albaran hecho por SQL: una linea de Tornillos (Iva 21 %) por importe, fecha 1 de enero + numero.</summary>
    Private Sub Nota(ByVal numero As Integer, ByVal cliente As Integer, ParamArray importes() As Double)
        ' The header copies Cl_Id, FP_Id and RIva_Id from the client. Base and Importe both get
        ' the sum of the amounts, IVA and CuotaIVA stay at 0, and FraNum 0 marks the albaran as
        ' not invoiced. For example, Nota(1, 1, 30, 9) makes albaran 1 of client 1 with Base 39.
        Db.Exec("INSERT INTO Albaranes (Numero, Fecha, Cl_Id, Base, IVA, CuotaIVA, Importe, Sel, Impr, FP_Id, RIva_Id, FraNum) " &
                "SELECT @p0, @p1, Cl_Id, @p2, 0, 0, @p2, 0, 0, FP_Id, RIva_Id, 0 FROM Clientes WHERE Cl_Id = @p3", numero, Fecha(numero), importes.Sum(), cliente)
        For i = 0 To importes.Length - 1
            ' Each amount becomes one Tornillos line with Unidades 1 and Precio equal to the
            ' amount, numbered LineaAlb 1, 2 and so on. The albaran is found by Numero, so the
            ' numbers used within one test must differ.
            Db.Exec("INSERT INTO Detalles (LineaAlb, LineaFra, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id, Alb_Id, Doc) " &
                    "SELECT @p0, 0, 2, 2, 'Tornillos', 1, @p1, 0, @p1, 2, Alb_Id, 'T' FROM Albaranes WHERE Numero = @p2", i + 1, importes(i), numero)
        Next
    End Sub

    Private Function Fecha(ByVal numero As Integer) As Date
        ' Number 1 gives 2 January of the current year, so each albaran in a test gets its own
        ' date.
        Return DateSerial(Now.Year, 1, 1).AddDays(numero)
    End Function

    Private Function Conceptos(ByVal numFactura As Integer) As String
        ' This joins the concepts of the invoice's lines in LineaFra order with "|", so a test can
        ' check the whole layout of an invoice with one string.
        Return String.Join("|", Db.Tabla("SELECT Concepto FROM Detalles INNER JOIN Facturas ON Detalles.Fra_Id = Facturas.Fra_Id WHERE Facturas.Numero = @p0 ORDER BY LineaFra", numFactura).
                                Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
    End Function

    Private Function Texto(ByVal numero As Integer) As String
        ' This builds the text line that the tests expect invoicing to write ahead of each
        ' albaran's lines, for example "Albaran 1 de 02/01/" followed by the year.
        Return "Albaran " & numero & " de " & Fecha(numero).ToString("dd/MM/yyyy")
    End Function

    <Fact>
    Public Sub NuevoAlbaranConClienteYLineasSeGuardaConSusTotales()
        Arrancar()
        Dim f = Ventana()
        ' With an empty table, the window proposes number 1, shown with five digits.
        Assert.Equal("00001", Ui.Run(Function() f.txtNumAlb.Text))
        Assert.Equal(15, Ui.Run(Function() f.dgvDetalles.Columns.Count))
        ElegirCliente("CLI000001")
        ' This opens the client card, which the handler registered just above selects and accepts.
        Ui.Run(Sub() f.btnListClientes.PerformClick())
        Linea(f, 0, "Tornillos", "3")
        Linea(f, 1, "Tuercas", "4")
        ' 3 × 10,00 + 4 × 2,25 = 30,00 + 9,00 = 39,00. The label uses a comma as the decimal
        ' separator.
        Assert.Equal("39,00", Ui.Run(Function() f.lblBaseImponible.Text))
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Guardar"))

        Dim a = Db.Tabla("SELECT * FROM Albaranes").Rows
        Assert.Equal(1, a.Count)
        Assert.Equal(1, a(0)("Numero"))
        Assert.Equal(0, a(0)("FraNum"))
        Assert.False(CBool(a(0)("Sel")) Or CBool(a(0)("Impr")))
        ' FP_Id 2 and RIva_Id 1 are both copied from client 1.
        Assert.Equal(2, a(0)("FP_Id"))
        Assert.Equal(1, a(0)("RIva_Id"))
        Assert.Equal(39.0, a(0)("Base"))
        ' 21 % of 39,00 is 8,19, making a total of 47,19. There is no recargo because client 1 has
        ' RIva_Id 1.
        Assert.Equal(8.19, a(0)("CuotaIVA"))
        Assert.Equal(47.19, a(0)("Importe"))
        Dim d = Db.Tabla("SELECT * FROM Detalles ORDER BY LineaAlb").Rows
        Assert.Equal(2, d.Count)
        Assert.Equal("Tuercas", d(1)("Concepto"))
        Assert.Equal(9.0, d(1)("Importe"))
        ' A line that is saved but not invoiced has no Fra_Id.
        Assert.True(IsDBNull(d(1)("Fra_Id")))
    End Sub

    <Fact>
    Public Sub AbrirEditarYGuardarUnAlbaran()
        Arrancar()
        Nota(1, 1, 30, 9)
        Dim f = Ventana()
        ' The listing choice is prepared before Abrir is pressed, in the same way as the card
        ' handlers above, so albaran 1 is the one that opens.
        Listados.ElegirEnListado("Numero", "1")
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Abrir"))
        Assert.Equal("Ana Perez", Ui.Run(Function() f.txtCliNombre.Text))
        Assert.Equal("39,00", Ui.Run(Function() f.lblBaseImponible.Text))
        ' The Precio of that line is 30, so 2 units make 60,00 and the base becomes 60 + 9 = 69.
        Teclear(f, "Unidades", 0, "2")
        Ui.Run(Sub() Pulsar(f.ToolStrip2, "Añadir Fila"))
        ' A text-only line with no product is saved with Prod_Id 1, as asserted below.
        Teclear(f, "Concepto", 2, "Entregado en obra")
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Guardar"))

        Assert.Equal(69.0, Db.Valor("SELECT Base FROM Albaranes WHERE Numero = 1"))
        Dim d = Db.Tabla("SELECT * FROM Detalles ORDER BY LineaAlb").Rows
        Assert.Equal(3, d.Count)
        Assert.Equal(60.0, d(0)("Importe"))
        Assert.Equal("Entregado en obra", d(2)("Concepto"))
        Assert.Equal(1, d(2)("Prod_Id"))
    End Sub

    <Fact>
    Public Sub EliminarUnAlbaranBorraCabeceraYLineas()
        Arrancar()
        Nota(1, 1, 30)
        Dim f = Ventana()
        Listados.ElegirEnListado("Numero", "1")
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Abrir"))
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Eliminar"))

        ' The confirmation asked before deleting is the last message recorded.
        Assert.StartsWith("¿Desea Eliminar el Albaran?", Ui.Mensajes.Last())
        Assert.Equal(0L, Db.Valor("SELECT count(*) FROM Albaranes"))
        Assert.Equal(0L, Db.Valor("SELECT count(*) FROM Detalles"))
        ' Once the table is empty again, the window proposes number 1 once more.
        Assert.Equal("00001", Ui.Run(Function() f.txtNumAlb.Text))
    End Sub

    <Fact>
    Public Sub GuardarUnAlbaranFacturadoPoneAlDiaSuFactura()
        Arrancar()
        Nota(1, 1, 30)
        Nota(2, 1, 20)
        Ui.Run(Sub()
                   ' Passing 0 makes a new invoice. The next call passes 1 and adds albaran 2 to
                   ' invoice 1, as the checks on Conceptos(1) below show.
                   FacturarAlbaran(1, 0, FechaFra.FechaAlbaran, Today, False, False, True, False)
                   FacturarAlbaran(2, 1, FechaFra.FechaAlbaran, Today, False, False, True, False)
               End Sub)
        Dim f = Ventana()
        Listados.ElegirEnListado("Numero", "1")
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Abrir"))
        Assert.Equal("Facturado en la Factura Nº 1", Ui.Run(Function() f.lblNumFra.Text))
        ' The header panel is disabled for an invoiced albaran, while its lines can still be
        ' edited.
        Assert.False(Ui.Run(Function() f.Panel1.Enabled))
        ' Setting 2 units on the 30,00 line raises albaran 1 to 60. The invoice base then becomes
        ' 60 + 20 = 80, and the total 80 × 1,21 = 96,80.
        Teclear(f, "Unidades", 1, "2")
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Guardar"))

        Dim fra = Db.Tabla("SELECT * FROM Facturas").Rows(0)
        Assert.Equal(80.0, fra("Base"))
        Assert.Equal(96.8, fra("Importe"))
        ' The precision argument rounds both values to two decimals before comparing, so rounding
        ' in the split between receipts does not fail the check.
        Assert.Equal(96.8, CDbl(Db.Valor("SELECT sum(Importe) FROM Recibos WHERE Fra_Id = @p0", fra("Fra_Id"))), 2)
        ' The invoice lines are rebuilt in albaran order, with each albaran's text line followed
        ' by its own lines.
        Assert.Equal(Texto(1) & "|Tornillos|" & Texto(2) & "|Tornillos", Conceptos(1))
        Assert.Equal(60.0, Db.Valor("SELECT Base FROM Albaranes WHERE Numero = 1"))
    End Sub

    ''' <summary>El albaran 4 del cliente 1 no se marca: el 3, del cliente 2, va igualmente a otra factura.</summary>
    <Fact>
    Public Sub FacturarAlbaranesHaceUnaFacturaPorClienteConSusLineasYRecibos()
        Arrancar()
        Nota(1, 1, 30, 9)
        Nota(2, 1, 20)
        Nota(3, 2, 100)
        Nota(4, 1, 5)
        Dim f = Ui.Run(Function()
                           Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactFacturarAlbaranes.PerformClick()
                           Return Global.MDIFra.My.MyProject.Forms.frmFraFacturarAlbaranes
                       End Function)
        Ui.Run(Sub() f.btnMostrar.PerformClick())
        ' All four albaranes are listed because none has been invoiced yet.
        Assert.Equal(4, Ui.Run(Function() f.dgvAlbaranes.Rows.Count))
        Ui.Run(Sub()
                   For Each r As DataGridViewRow In f.dgvAlbaranes.Rows
                       r.Cells("Sel").Value = CInt(r.Cells("Numero").Value) <> 4
                   Next
                   ' EndEdit ensures no cell is still in edit mode when Facturar reads the ticks.
                   f.dgvAlbaranes.EndEdit()
                   f.btnFacturarAlbaranes.PerformClick()
               End Sub)

        Assert.Equal(2, Ui.Run(Function() f.dgvFacturas.Rows.Count))
        ' Albaranes 1 and 2 go to invoice 1 (client 1), albaran 3 goes to invoice 2 (client 2),
        ' and albaran 4 stays at 0.
        Assert.Equal("1|1|2|0", String.Join("|", Db.Tabla("SELECT FraNum FROM Albaranes ORDER BY Numero").Rows.Cast(Of DataRow)().Select(Function(r) r(0))))
        Dim fras = Db.Tabla("SELECT * FROM Facturas ORDER BY Numero").Rows
        ' For client 1: 30 + 9 + 20 = 59, and 21 % Iva is 12,39, giving a total of 71,39 with no
        ' retention.
        Assert.Equal(New Object() {1, 59.0, 12.39, 71.39, 0.0, 0.0}, {fras(0)("Cl_Id"), fras(0)("Base"), fras(0)("CuotaIVA"), fras(0)("Importe"), fras(0)("Ret"), fras(0)("ImpRet")})
        ' For client 2, with recargo: 100 × (21 % + 5,2 %) = 26,20, giving a total of 126,20.
        Assert.Equal(New Object() {2, 100.0, 26.2, 126.2}, {fras(1)("Cl_Id"), fras(1)("Base"), fras(1)("CuotaIVA"), fras(1)("Importe")})
        ' Albaran 1 brings two Tornillos lines and albaran 2 brings one, each placed after its
        ' text line.
        Assert.Equal(Texto(1) & "|Tornillos|Tornillos|" & Texto(2) & "|Tornillos", Conceptos(1))
        Dim rec = Db.Tabla("SELECT Recibos.* FROM Recibos INNER JOIN Facturas ON Recibos.Fra_Id = Facturas.Fra_Id WHERE Facturas.Numero = 1 ORDER BY NPlazo").Rows
        Assert.Equal(2, rec.Count)
        ' Only the sum is checked, because 71,39 cannot be split into two equal amounts in whole
        ' cents.
        Assert.Equal(71.39, CDbl(rec(0)("Importe")) + CDbl(rec(1)("Importe")), 2)
        ' The receipt number is taken from invoice 1, and the receipt keeps the invoice's client.
        Assert.Equal("FRA 0001", rec(1)("Numero"))
        Assert.Equal(1, rec(1)("Cl_Id"))
    End Sub

    <Fact>
    Public Sub NumeroNuevoEsElSiguienteYUnoRepetidoNoSeGuarda()
        Arrancar()
        Nota(1, 1, 30)
        Nota(2, 1, 20)
        Dim f = Ventana()
        ' After albaranes 1 and 2 exist, the window proposes number 3.
        Assert.Equal("00003", Ui.Run(Function() f.txtNumAlb.Text))
        ' The proposed date is that of the latest albaran: Fecha(2), which is 3 January.
        Assert.Equal(Fecha(2).ToString("dd/MM/yyyy"), Ui.Run(Function() f.txtFechaAlb.Text))
        ElegirCliente("CLI000001")
        Ui.Run(Sub() f.btnListClientes.PerformClick())
        Linea(f, 0, "Tornillos", "1")
        Ui.Run(Sub()
                   ' Number 2 already exists, so Guardar refuses and writes nothing. The counts
                   ' stay at two albaranes with one line each.
                   f.txtNumAlb.Text = "2"
                   Pulsar(f.ToolStrip1, "Guardar")
               End Sub)

        Assert.Contains("Ya existe un Albaran con ese Numero.", Ui.Mensajes.Last())
        Assert.Equal(2L, Db.Valor("SELECT count(*) FROM Albaranes"))
        Assert.Equal(2L, Db.Valor("SELECT count(*) FROM Detalles"))
    End Sub

    <Fact>
    Public Sub FacturarAlbaranConRecargoSumaElRecargoDeCadaLineaYRepartePlazos()
        Arrancar()
        Nota(1, 2, 100, 50)
        Dim n As Long = 0
        ' n goes in as 0 and comes back as 1. So 0 asks for a new invoice, and the number of the
        ' invoice made is written back into n.
        Assert.True(Ui.Run(Function() FacturarAlbaran(1, n, FechaFra.FechaAlbaran, Today, False, False, True, False)))

        Assert.Equal(1L, n)
        Dim fra = Db.Tabla("SELECT * FROM Facturas").Rows(0)
        ' Iva 21 + 10,50 y recargo 5,20 + 2,60
        Assert.Equal(New Object() {150.0, 39.3, 189.3}, {fra("Base"), fra("CuotaIVA"), fra("Importe")})
        Dim rec = Db.Tabla("SELECT * FROM Recibos ORDER BY NPlazo").Rows
        ' The total of 189,30 splits into two equal payments of 94,65.
        Assert.Equal(New Object() {94.65, 94.65}, {rec(0)("Importe"), rec(1)("Importe")})
        ' Due dates run from the albaran date, Fecha(1): 30 days for the first payment and 30 more
        ' for the second.
        Assert.Equal(Fecha(1).AddDays(30), rec(0)("Vto"))
        Assert.Equal(Fecha(1).AddDays(60), rec(1)("Vto"))
        Assert.Equal(2, rec(1)("Cl_Id"))
    End Sub

    <Fact>
    Public Sub QuitarAlbaranesDeSuFacturaRecalculaLaFacturaYSusRecibos()
        Arrancar()
        Nota(1, 2, 100)
        Nota(2, 2, 50)
        Ui.Run(Sub()
                   FacturarAlbaran(1, 0, FechaFra.FechaAlbaran, Today, False, False, True, False)
                   FacturarAlbaran(2, 1, FechaFra.FechaAlbaran, Today, False, False, True, False)
               End Sub)
        ' Albaranes of 100 and 50 for client 2, with Iva and recargo, give 150 × 1,262 = 189,30.
        Assert.Equal(189.3, Db.Valor("SELECT Importe FROM Facturas"))

        ' Taking albaran 2 out leaves 100 in the invoice, giving 100 × 1,262 = 126,20.
        Ui.Run(Sub() QuitFacturarAlbaran(2, True))
        Dim fra = Db.Tabla("SELECT * FROM Facturas").Rows(0)
        Assert.Equal(New Object() {100.0, 26.2, 126.2}, {fra("Base"), fra("CuotaIVA"), fra("Importe")})
        Assert.Equal(0, Db.Valor("SELECT FraNum FROM Albaranes WHERE Numero = 2"))
        Dim d = Db.Tabla("SELECT Detalles.* FROM Detalles INNER JOIN Albaranes ON Detalles.Alb_Id = Albaranes.Alb_Id WHERE Numero = 2").Rows
        ' Only the albaran's own line, LineaAlb 1, remains under it, and that line no longer
        ' belongs to an invoice.
        Assert.Equal(1, d.Count)
        Assert.Equal(1, d(0)("LineaAlb"))
        Assert.True(IsDBNull(d(0)("Fra_Id")))
        ' The receipts are recalculated to match the invoice's new total.
        Assert.Equal(126.2, CDbl(Db.Valor("SELECT sum(Importe) FROM Recibos")), 2)

        ' El ultimo albaran deja la factura vacia, con sus recibos a 0 y del mismo cliente y numero
        Ui.Run(Sub() QuitFacturarAlbaran(1, True))
        ' The invoice row itself remains, with its total at 0.
        Assert.Equal(0.0, Db.Valor("SELECT Importe FROM Facturas"))
        Dim rec = Db.Tabla("SELECT * FROM Recibos").Rows
        Assert.Equal(2, rec.Count)
        Assert.All(rec.Cast(Of DataRow)(), Sub(r)
                                               Assert.Equal(2, r("Cl_Id"))
                                               Assert.Equal("FRA 0001", r("Numero"))
                                               Assert.Equal(0.0, r("Importe"))
                                               ' fra was read before the last QuitFacturarAlbaran,
                                               ' so its Fecha is the invoice date that the receipts
                                               ' keep.
                                               Assert.Equal(fra("Fecha"), r("Fecha"))
                                           End Sub)
    End Sub
End Class

''' <summary>La ventana de facturas (frmFraFactura): hacer y guardar facturas, y las reglas en que se apoya.</summary>
<Collection("Programa")>
Public Class FacturaTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ' Tipos de Iva, formas de pago, familias, productos y clientes antes de conectar, para que
    ' AbrirBaseDatos cargue LIva; las filas 1 son las que el crearia (Exento, Contado, TEXT, TEXTO).
    Private Sub Sembrar()
        Db.Reset()
        Db.Exec("INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec, Bloq) VALUES (1,'Exento',0,0,1),(2,'General',21,5.2,0),(3,'Reducido',10,1.4,0)")
        Db.Exec("INSERT INTO FP (FP_Id, Nombre, Plazos, PDias, MDias, DM, Bloq) VALUES (1,'Contado',1,0,0,'D',1),(2,'30-60-90',3,30,30,'D',0)")
        Db.Exec("INSERT INTO Familias (Fam_Id, Nombre, Bloq) VALUES (1,'TEXT',1),(2,'VARIOS',0)")
        Db.Exec("INSERT INTO Productos (Prod_Id, Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES " &
                "(1,'TXT000000','TEXTO',0,0,0,1,1,1),(2,'000000001','Tornillos',1,10,0,2,2,0),(3,'000000002','Libros',1,25,0,3,2,0)")
        Dim cli = "INSERT INTO Clientes (Codigo, Cuenta, Nombre, Apellido1, Apellido2, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN, MandatoRef, MandatoFecha, FP_Id, RIva_Id, CoIng_Id, dtCom, ImpAlbValor, NCopAlb, NCopFra, CliAsJuridica, ObservInt, ObservAlb, ObservFra) " &
                  "VALUES (@p0, @p1, @p1, '', '', 'Calle Mayor 1', '26001', 'Logroño', 'La Rioja', '11111111H', '', '', '', '', 'Banco', '', '', '', '2026-01-01', @p2, @p3, 1, 0, 0, 1, 1, 1, '', '', '')"
        Db.Exec(cli, "000000001", "Cliente Normal", 2, 1)
        Db.Exec(cli, "000000002", "Cliente Recargo", 1, 2)
        Db.Exec(cli, "000000003", "Cliente Exento", 1, 3)
        Db.Arrancar(reiniciar:=False)
    End Sub

    ''' <summary>Facturacion > Facturas, como lo abre el usuario.</summary>
    Private Function Abrir() As frmFraFactura
        Return Ui.Run(Function()
                          Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactFacturas.PerformClick()
                          Return Global.MDIFra.My.MyProject.Forms.frmFraFactura
                      End Function)
    End Function

    ''' <summary>El cliente se elige en su ficha (Tag "Salir"): su fila y Aceptar.</summary>
    Private Sub ElegirCliente(ByVal f As frmFraFactura, ByVal codigo As String)
        Ui.AlAbrir(Of frmFraFichaClientes)(Sub(c)
                                               c.dgvList.CurrentCell = c.dgvList.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Codigo").Value) = codigo).Cells("Cuenta")
                                               Pulsar(c.ToolStrip1.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Aceptar"))
                                           End Sub)
        Ui.Run(Sub() f.btnListClientes.PerformClick())
    End Sub

    ''' <summary>Listado Productos en la fila dada: la ficha de productos (Tag "Salir"), su fila y Aceptar.</summary>
    Private Sub ElegirProducto(ByVal f As frmFraFactura, ByVal fila As Integer, ByVal prodId As Integer)
        Dim codigo = CStr(Db.Valor("SELECT Codigo FROM Productos WHERE Prod_Id = @p0", prodId))
        Ui.AlAbrir(Of frmFraFichaProductos)(Sub(x)
                                                x.dgvList.CurrentCell = x.dgvList.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Codigo").Value) = codigo).Cells("Nombre")
                                                Pulsar(x.ToolStrip1.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Aceptar"))
                                            End Sub)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", fila)
                   Pulsar(f.mnuDetListProd)
               End Sub)
    End Sub

    ''' <summary>Escribe en una celda de las lineas como el usuario: entra en edicion, escribe y sale.</summary>
    Private Sub Escribir(ByVal f As frmFraFactura, ByVal columna As String, ByVal fila As Integer, ByVal texto As String)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles(columna, fila)
                   If f.dgvDetalles.BeginEdit(True) Then
                       f.dgvDetalles.EditingControl.Text = texto
                       f.dgvDetalles.EndEdit()
                   End If
               End Sub)
    End Sub

    Private Function Totales(ByVal f As frmFraFactura) As String
        Return Ui.Run(Function() f.lblBaseImponible.Text & " " & f.lblIva.Text & " " & f.lblImpRet.Text & " " & f.lblTotalFra.Text)
    End Function

    ''' <summary>Intro en una caja, como la tecla del usuario.</summary>
    Private Sub Intro(ByVal caja As Control)
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(caja, {New KeyPressEventArgs(ChrW(13))})
    End Sub

    <Fact>
    Public Sub HacerYGuardarUnaFactura()
        Sembrar()
        Dim f = Abrir()
        Assert.Equal("00001", Ui.Run(Function() f.txtNumFra.Text))
        Ui.Run(Sub()
                   f.txtFechaFra.Text = "15/03/" & AñoEjer
                   f.txtRet.Text = "15"
               End Sub)
        ElegirCliente(f, "000000001")
        ElegirProducto(f, 0, 2)
        Escribir(f, "Unidades", 0, "3")
        ElegirProducto(f, 1, 3)
        Escribir(f, "Concepto", 2, "Gracias por su compra")
        Assert.Equal("55,00 8,80 8,25 55,55", Totales(f))

        Ui.Run(Sub() Pulsar(f.mnuFichaGuardar))

        Dim fra = Db.Tabla("SELECT * FROM Facturas").Rows.Cast(Of DataRow)().Single()
        Assert.Equal({1, New Date(AñoEjer, 3, 15), 55.0, 8.8, 15.0, 8.25, 55.55, 2}, {fra("Numero"), fra("Fecha"), fra("Base"), fra("CuotaIVA"), fra("Ret"), fra("ImpRet"), fra("Importe"), fra("FP_Id")})
        Assert.Equal({"1 Tornillos 30", "2 Libros 25", "3 Gracias por su compra 0"},
                     Db.Tabla("SELECT * FROM Detalles WHERE Fra_Id = @p0 ORDER BY LineaFra", fra("Fra_Id")).Rows.Cast(Of DataRow)().Select(Function(r) r("LineaFra") & " " & r("Concepto") & " " & r("Importe")))
        Assert.Equal({"FRA 0001 18,52", "FRA 0001 18,52", "FRA 0001 18,51"},
                     Db.Tabla("SELECT * FROM Recibos ORDER BY NPlazo").Rows.Cast(Of DataRow)().Select(Function(r) r("Numero") & " " & r("Importe")))
        Assert.Equal("0001", Ui.Run(Function() f.txtNumFra.Text))
    End Sub

    ''' <summary>
    ''' Iva por tipo, el recargo de equivalencia una vez por linea (dos lineas al 21 %: 10,40, no
    ''' 5,20 + 10,40), y el exento, que pone el Iva por defecto en cada producto.
    ''' </summary>
    <Fact>
    Public Sub RecalcularIvaYRecargoPorTipo()
        Sembrar()
        Dim f = Abrir()
        ElegirCliente(f, "000000002")
        ElegirProducto(f, 0, 2)
        Escribir(f, "Unidades", 0, "10")
        ElegirProducto(f, 1, 2)
        Escribir(f, "Unidades", 1, "10")
        ElegirProducto(f, 2, 3)
        Escribir(f, "Unidades", 2, "4")

        Assert.Equal({"200 21 42 5,2 10,4", "100 10 10 1,4 1,4"},
                     Ui.Run(Function() f.dgvIvas.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))).ToArray()))
        Assert.Equal("300,00 63,80 0,00 363,80", Totales(f))

        Ui.Run(Sub() Pulsar(f.mnuFichaSalir))
        f = Abrir()
        ElegirCliente(f, "000000003")
        ElegirProducto(f, 0, 2)
        Assert.Equal("1 0", Ui.Run(Function() f.dgvDetalles("Iva_Id", 0).Value & " " & f.dgvDetalles("Iva", 0).Value))
        Assert.Equal("10,00 0,00 0,00 10,00", Totales(f))
    End Sub

    ''' <summary>La retencion se aplica con Intro; vaciada, Intro la deja en 0.</summary>
    <Fact>
    Public Sub LaRetencionVaciaConIntroEsCero()
        Sembrar()
        Dim f = Abrir()
        ElegirCliente(f, "000000001")
        ElegirProducto(f, 0, 2)
        Ui.Run(Sub()
                   f.txtRet.Text = "15"
                   Intro(f.txtRet)
               End Sub)
        Assert.Equal("10,00 2,10 1,50 10,60", Totales(f))
        Ui.Run(Sub()
                   f.txtRet.Text = ""
                   Intro(f.txtRet)
               End Sub)
        Assert.Equal("10,00 2,10 0,00 12,10", Totales(f))
        Assert.Equal("0,00", Ui.Run(Function() f.txtRet.Text))
    End Sub

    ''' <summary>
    ''' Un guardado que falla (un concepto pegado de mas de 50 letras) se puede repetir, en una
    ''' factura nueva y en una ya guardada, sin cambiar el numero.
    ''' </summary>
    <Fact>
    Public Sub UnGuardarQueFallaSePuedeRepetir()
        Sembrar()
        Dim f = Abrir()
        ElegirCliente(f, "000000001")
        Dim guardar = Sub(concepto As String)
                          Escribir(f, "Concepto", 0, concepto)
                          Ui.Run(Sub() Pulsar(f.mnuFichaGuardar))
                      End Sub
        guardar("Reparacion completa de la instalacion electrica del local")
        guardar("Reparacion de la instalacion")
        Assert.Equal("Reparacion de la instalacion", Db.Valor("SELECT Concepto FROM Detalles"))

        guardar("Revision completa de la instalacion electrica del local")
        guardar("Revision de la instalacion")
        Assert.Equal("Revision de la instalacion", Db.Valor("SELECT Concepto FROM Detalles"))
        Assert.Equal(1L, CLng(Db.Valor("SELECT COUNT(*) FROM Facturas")))
    End Sub

    ''' <summary>
    ''' Sin Calcular Vencimientos, un numero nuevo solo renumera los recibos guardados: no se
    ''' borran ni se añaden aunque la forma de pago elegida antes en la rejilla tenga otros plazos.
    ''' </summary>
    <Fact>
    Public Sub SinCalcularVencimientosElNumeroNuevoSoloRenumeraLosRecibos()
        Sembrar()
        Dim f = Abrir()
        Ui.Run(Sub() f.txtFechaFra.Text = "15/03/" & AñoEjer)
        Dim recibos = Function() Db.Tabla("SELECT Numero, Cl_Id, Fra_Id, Importe, Vto FROM Recibos ORDER BY Rec_Id").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
        Dim renumerar = Sub(cliente As String, fp As String, numero As String)
                            ElegirCliente(f, cliente)
                            ElegirProducto(f, 0, 2)
                            Ui.Run(Sub() Pulsar(f.mnuFichaGuardar))
                            Dim antes = recibos()
                            Dim viejo = Ui.Run(Function() f.txtNumFra.Text)
                            Listados.ElegirEnListado("Nombre", fp)
                            Ui.Run(Sub()
                                       f.TabControl1.SelectedIndex = 1
                                       f.chkVtos.Checked = True
                                       f.btnListFP.PerformClick()
                                       f.chkVtos.Checked = False
                                       f.txtNumFra.Text = numero
                                       Pulsar(f.mnuFichaGuardar)
                                   End Sub)
                            Assert.Equal(antes.Select(Function(r) r.Replace("FRA " & viejo, "FRA 000" & numero)), recibos())
                        End Sub
        ' 30-60-90 (tres recibos) y en la rejilla Contado; Contado y en la rejilla tres plazos
        renumerar("000000001", "Contado", "5")
        Ui.Run(Sub() Pulsar(f.mnuFichaNuevo))
        renumerar("000000002", "30-60-90", "7")
    End Sub

    ''' <summary>
    ''' Los vencimientos salen de la forma de pago: la del cliente (Contado, uno en la fecha) y la
    ''' elegida en su lista (tres, a 30, 60 y 90 dias; el ultimo se queda con los centimos).
    ''' </summary>
    <Fact>
    Public Sub VencimientosSegunLaFormaDePago()
        Sembrar()
        Dim f = Abrir()
        Ui.Run(Sub() f.txtFechaFra.Text = "31/01/" & AñoEjer)
        ElegirCliente(f, "000000002")
        ElegirProducto(f, 0, 2)
        Escribir(f, "Unidades", 0, "10")
        Dim vtos = Function() Ui.Run(Function() f.dgvVtos.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CDate(r.Cells("FechaVto").Value).ToString("dd/MM") & " " & r.Cells("NPlazo").Value & "/" & r.Cells("TPlazo").Value & " " & r.Cells("ImpVto").Value).ToArray())
        Assert.Equal({"31/01 1/1 126,2"}, vtos())

        Listados.ElegirEnListado("Nombre", "30-60-90")
        Ui.Run(Sub()
                   f.TabControl1.SelectedIndex = 1
                   f.btnListFP.PerformClick()
               End Sub)

        Assert.Equal("30-60-90", Ui.Run(Function() f.txtFP.Text))
        Dim feb = New Date(AñoEjer, 1, 31).AddDays(30).ToString("dd/MM")
        Assert.Equal({feb & " 1/3 42,07", New Date(AñoEjer, 1, 31).AddDays(60).ToString("dd/MM") & " 2/3 42,07", New Date(AñoEjer, 1, 31).AddDays(90).ToString("dd/MM") & " 3/3 42,06"}, vtos())
    End Sub

    ''' <summary>
    ''' Guardar pide cliente, y la fecha debe quedar entre la de la factura anterior y la de la
    ''' siguiente por numero (1 del 1 de marzo, 3 del 20 de marzo: la 2 va del 1 al 20).
    ''' </summary>
    <Fact>
    Public Sub GuardarPideClienteYFechaEntreLasFacturasVecinas()
        Sembrar()
        Db.Exec("INSERT INTO Facturas (Numero, Fecha, Cl_Id, Base, IVA, CuotaIVA, Ret, ImpRet, Importe, Sel, Impr, Conta, FP_Id, RIva_Id) VALUES (1, @p0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 1), (3, @p1, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 1)",
                New Date(AñoEjer, 3, 1), New Date(AñoEjer, 3, 20))
        Dim f = Abrir()
        Assert.Equal("00004", Ui.Run(Function() f.txtNumFra.Text))
        Escribir(f, "Concepto", 0, "Portes")
        Ui.Run(Sub() Pulsar(f.mnuFichaGuardar))
        Assert.Contains("No hay Cliente seleccionado.", Ui.Mensajes)

        ElegirCliente(f, "000000001")
        Dim guardar = Sub(fecha As String)
                          Ui.Run(Sub()
                                     f.txtNumFra.Text = "2"
                                     f.txtFechaFra.Text = fecha & "/" & AñoEjer
                                     Pulsar(f.mnuFichaGuardar)
                                 End Sub)
                      End Sub
        guardar("21/03")
        guardar("28/02")
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM Facturas WHERE Numero = 2")))
        Assert.Contains("Error : La fecha es posterior a la fecha de la siguiente Factura.", Ui.Mensajes)
        Assert.Contains("Error : La fecha es anterior a la fecha de la Factura anterior.", Ui.Mensajes)

        guardar("20/03")
        Assert.Equal(New Date(AñoEjer, 3, 20), CDate(Db.Valor("SELECT Fecha FROM Facturas WHERE Numero = 2")))
    End Sub

    ''' <summary>
    ''' Una linea que viene de un albaran no se edita, ni se borra o elimina, en la factura (abierta
    ''' desde el listado de facturas); las demas si.
    ''' </summary>
    <Fact>
    Public Sub UnaLineaDeAlbaranNoSePuedeModificar()
        Sembrar()
        Db.Exec("INSERT INTO Albaranes (Alb_Id, Numero, Fecha, Cl_Id, Base, IVA, CuotaIVA, Importe, Sel, Impr, FP_Id, RIva_Id, FraNum) VALUES (1, 5, @p0, 1, 20, 0, 4.2, 24.2, 0, 0, 1, 1, 1)", New Date(AñoEjer, 3, 1))
        Db.Exec("INSERT INTO Facturas (Fra_Id, Numero, Fecha, Cl_Id, Base, IVA, CuotaIVA, Ret, ImpRet, Importe, Sel, Impr, Conta, FP_Id, RIva_Id) VALUES (1, 1, @p0, 1, 30, 0, 6.3, 0, 0, 36.3, 0, 0, 0, 1, 1)", New Date(AñoEjer, 3, 1))
        Db.Exec("INSERT INTO Detalles (LineaAlb, LineaFra, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id, Fra_Id, Alb_Id, Doc) VALUES " &
                "(1, 1, 2, 2, 'Del albaran', 2, 10, 0, 20, 2, 1, 1, 'A'), (0, 2, 2, 2, 'De la factura', 1, 10, 0, 10, 2, 1, NULL, 'T')")
        Dim f = Abrir()
        Listados.ElegirEnListado("Numero", "1")
        Ui.Run(Sub() Pulsar(f.mnuFichaAbrir))
        Assert.Equal("30,00 6,30 0,00 36,30", Totales(f))

        Escribir(f, "Unidades", 0, "9")
        Assert.Contains("La Linea de Detalle pertenece a un Albaran y no se puede Modificar" & vbNewLine & vbNewLine & "Vaya a Albaranes para poder modificarlo.", Ui.Mensajes)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", 0)
                   Pulsar(f.mnuDetBorrarFila)
                   Pulsar(f.mnuDetEliminarFila)
               End Sub)
        Escribir(f, "Unidades", 1, "2")

        Assert.Equal({"Del albaran 2 20", "De la factura 2,00 20"},
                     Ui.Run(Function() f.dgvDetalles.Rows.Cast(Of DataGridViewRow)().Take(2).Select(Function(r) r.Cells("Concepto").Value & " " & r.Cells("Unidades").Value & " " & r.Cells("Importe").Value).ToArray()))
        Assert.Equal("40,00 8,40 0,00 48,40", Totales(f))
    End Sub

    ''' <summary>
    ''' Albaranes de un cliente con recargo: al añadirlos y quitarlos, la factura guarda Iva y
    ''' recargo una vez por linea, y al quitar el ultimo sus recibos siguen con su numero, fecha y
    ''' forma de pago.
    ''' </summary>
    <Fact>
    Public Sub AñadirYQuitarAlbaranesDeUnClienteConRecargo()
        Sembrar()
        Db.Exec("INSERT INTO Albaranes (Alb_Id, Numero, Fecha, Cl_Id, Base, IVA, CuotaIVA, Importe, Sel, Impr, FP_Id, RIva_Id, FraNum) VALUES (1, 5, @p0, 2, 200, 0, 52.4, 252.4, 0, 0, 2, 2, 0)", New Date(AñoEjer, 3, 1))
        Db.Exec("INSERT INTO Detalles (LineaAlb, LineaFra, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id, Alb_Id, Doc) VALUES (1, 0, 2, 2, 'Uno', 10, 10, 0, 100, 2, 1, 'A'), (2, 0, 2, 2, 'Dos', 10, 10, 0, 100, 2, 1, 'A')")
        Dim f = Abrir()
        Ui.Run(Sub() f.txtFechaFra.Text = "15/03/" & AñoEjer)
        ElegirCliente(f, "000000002")
        Escribir(f, "Concepto", 0, "Pedido de marzo")
        Ui.Run(Sub() Pulsar(f.mnuFichaGuardar))
        Dim cabecera = Function() String.Join(" ", Db.Tabla("SELECT Base, CuotaIVA, Importe FROM Facturas").Rows(0).ItemArray)

        Listados.ElegirEnListado("Numero", "5")
        Ui.Run(Sub()
                   f.TabControl1.SelectedIndex = 3
                   f.btnAñadirAlbaran.PerformClick()
               End Sub)
        Assert.Equal("200 52,4 252,4", cabecera())
        Assert.Equal(1, Ui.Run(Function() f.dgvAlbaranes.RowCount))

        Ui.Run(Sub()
                   f.chkVtos.Checked = True
                   f.dgvAlbaranes.CurrentCell = f.dgvAlbaranes("Numero", 0)
                   f.btnQuitarAlbaran.PerformClick()
               End Sub)
        Assert.Equal("0 0 0", cabecera())
        Assert.Equal(0L, CLng(Db.Valor("SELECT FraNum FROM Albaranes")))
        Assert.Equal({"FRA 0001 2 " & New Date(AñoEjer, 3, 15).ToString()}, Db.Tabla("SELECT * FROM Recibos").Rows.Cast(Of DataRow)().Select(Function(r) r("Numero") & " " & r("Cl_Id") & " " & CDate(r("Fecha")).ToString()))
    End Sub
End Class

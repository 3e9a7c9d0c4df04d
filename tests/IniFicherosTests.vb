''' <summary>Herramientas > Inicializar Ficheros: cada grupo vacia sus tablas marcadas y deja las filas Bloq.</summary>
<Collection("Programa")>
Public Class IniFicherosTests
    Implements IDisposable

    ''' <summary>
    ''' Runs after every test in this class and closes the database the test worked on.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>
    ''' The exact question every Borrar button asks, compared as a whole against the recorded
    ''' message lists.
    ''' </summary>
    Private Const Confirmacion = "¿Está seguro de borrar los datos de los Ficheros seleccionados?"

    ''' <summary>Abre la ventana desde el menu, hace lo que el usuario y sale.</summary>
    Private Sub EnVentana(ByVal accion As Action(Of frmFraIniFicheros))
        ' The handler is registered before the menu click below, so it acts on the window as soon
        ' as it appears and then closes it with btnSalir.
        Ui.AlAbrir(Of frmFraIniFicheros)(Sub(f)
                                             accion(f)
                                             f.btnSalir.PerformClick()
                                         End Sub)
        ' Cleared before the click, so the assertions see only the messages this window raises.
        Ui.Mensajes.Clear()
        Ui.Run(Sub() Global.MDIFra.My.MyProject.Forms.MDIFra.mnuHerrIniFicheros.PerformClick())
    End Sub

    ''' <summary>Marca todas las casillas del grupo y pulsa su boton (Si).</summary>
    Private Sub Inicializar(ByVal grupo As Func(Of frmFraIniFicheros, GroupBox), ByVal boton As Func(Of frmFraIniFicheros, Button))
        EnVentana(Sub(f)
                      ' Only CheckBoxes placed directly in the group are ticked; OfType over
                      ' Controls does not descend into nested containers.
                      For Each c In grupo(f).Controls.OfType(Of CheckBox)()
                          c.Checked = True
                      Next
                      ' The Yes answer is queued before the click, so it answers the question the
                      ' button asks.
                      Ui.Respuestas.Enqueue(DialogResult.Yes)
                      boton(f).PerformClick()
                  End Sub)
        ' Solo la confirmacion: ni error ni "No hay Ficheros seleccionados"
        Assert.Equal({Confirmacion}, Ui.Mensajes.ToArray())
    End Sub

    ''' <summary>Herramientas > Configurar Aplicacion: la conexion de nuevo (AbrirBaseDatos).</summary>
    Private Sub Reconectar()
        ' Enters Db.Codigo with a fixed database name, user and password, then accepts, as a user
        ' would on the configuration window.
        Ui.AlAbrir(Of frmFraConfig)(Sub(f)
                                        f.txtCodigo.Text = Db.Codigo
                                        f.txtBaseDatos.Text = "BD01"
                                        f.txtUsuario.Text = "mdifra"
                                        f.txtContraseña.Text = "cd1234"
                                        f.btnAceptar.PerformClick()
                                    End Sub)
        Ui.Run(Sub() Global.MDIFra.My.MyProject.Forms.MDIFra.mnuHerrConfig.PerformClick())
    End Sub

    Private Function Nombres(ByVal tabla As String) As String
        ' Sorts the names and joins them with commas, so each assertion compares one string; the
        ' table name is concatenated into the query.
        Return String.Join(",", Db.Tabla("SELECT Nombre FROM " & tabla & " ORDER BY 1").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
    End Function

    <Fact>
    Public Sub GeneralesBorraLosNoBloqueadosYDejaLosBloqueadosYLosPorDefecto()
        ' The expected names below include rows this test never inserts (Exento, Contado, Venta de
        ' Mercaderias, Compras de Mercaderias); they survive the clearing along with the blocked
        ' rows.
        Db.Arrancar()
        ' Each table gets one row with Bloq = 0 and one with Bloq = 1.
        For Each t In {"Iva (Nombre, Iva, Rec, Bloq) VALUES ('General', 21, 5.2, 0), ('Super', 4, 0.5, 1)",
                       "FP (Nombre, Plazos, PDias, MDias, DM, Bloq) VALUES ('Giro', 1, 30, 0, 'D', 0), ('Recibo', 2, 30, 30, 'D', 1)",
                       "CoIngresos (Nombre, Bloq) VALUES ('Servicios', 0), ('Alquileres', 1)",
                       "CoGastos (Nombre, Bloq) VALUES ('Suministros', 0), ('Seguros', 1)"}
            Db.Exec("INSERT INTO " & t)
        Next
        Inicializar(Function(f) f.grpBase, Function(f) f.btnBorrarFGenerales)
        ' General (Bloq 0) is removed; Super (Bloq 1) stays beside Exento.
        Assert.Equal("Exento,Super", Nombres("Iva"))
        Assert.Equal("Contado,Recibo", Nombres("FP"))
        Assert.Equal("Alquileres,Venta de Mercaderias", Nombres("CoIngresos"))
        Assert.Equal("Compras de Mercaderias,Seguros", Nombres("CoGastos"))
    End Sub

    <Fact>
    Public Sub EmpresaVaciaClientesYProductosDejaLosPorDefectoYTrasReconectarSeCreaUnCliente()
        Db.Arrancar()
        ' No client or supplier row is blocked here, so both tables must come out empty.
        Db.Exec("INSERT INTO Clientes (Codigo, Cuenta, Nombre) VALUES ('000000001', 'Uno', 'Uno'), ('000000002', 'Dos', 'Dos')")
        Db.Exec("INSERT INTO Proveedores (Codigo, Nombre) VALUES ('000000001', 'Prov')")
        Db.Exec("INSERT INTO Familias (Nombre, Bloq) VALUES ('Tornillos', 0)")
        ' Fam_Id 2 points at the Tornillos family just inserted.
        Db.Exec("INSERT INTO Productos (Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES ('TOR000001', 'Tornillo', 1, 2, 0, 1, 2, 0)")
        Db.Exec("INSERT INTO CFra (Nombre, Doc) VALUES ('Navidad', 'F')")
        ' The campaign line refers to campaign 1, so CFra and CDFra hold linked rows before
        ' clearing.
        Db.Exec("INSERT INTO CDFra (CFra_Id, Linea, Fam_Id, Prod_Id, Concepto, Iva_Id) VALUES (1, 1, 1, 1, 'Felices fiestas', 1)")
        Db.Exec("INSERT INTO Inmov (Codigo, Nombre) VALUES ('INM000001', 'Furgoneta')")
        ' The LAmort row hangs off the Inmov row above.
        Db.Exec("INSERT INTO LAmort (Inmov_Id, Importe) VALUES (1, 100)")
        Inicializar(Function(f) f.grpEmpresa, Function(f) f.btnBorrarFEmpresa)
        For Each t In {"Clientes", "Proveedores", "CFra", "CDFra", "Inmov", "LAmort"}
            Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM " & t)))
        Next
        ' The Tornillo product and the Tornillos family are gone; only TEXTO and TEXT remain.
        Assert.Equal("TEXTO", Nombres("Productos"))
        Assert.Equal("TEXT", Nombres("Familias"))

        ' Con la base vaciada y la conexion de nuevo, se hace una campaña con una linea de texto
        Reconectar()
        ' The campaign is created after reconnecting; the assertion below expects CFra_Id 1 and a
        ' text line pointing at the TEXTO product.
        CampanasTests.EnCampañas(Sub(f)
                                     Ui.Pulsar(f.mnuFichaNuevo)
                                     f.txtNombre.Text = "Nueva"
                                     CampanasTests.Escribir(f.dgvDetalles, "Concepto", 0, "Texto")
                                     Ui.Respuestas.Enqueue(DialogResult.Yes)
                                     Ui.Pulsar(f.mnuFichaGuardar)
                                 End Sub)
        ' Joins campaign, line and product, so one row gives id, name, line number and product
        ' name: 1 Nueva 1 TEXTO.
        Assert.Equal("1 Nueva 1 TEXTO", String.Join(" ", Db.Tabla("SELECT CFra.CFra_Id, CFra.Nombre, CDFra.Linea, Productos.Nombre FROM CFra INNER JOIN CDFra ON CFra.CFra_Id = CDFra.CFra_Id INNER JOIN Productos ON CDFra.Prod_Id = Productos.Prod_Id").Rows(0).ItemArray))
    End Sub

    <Fact>
    Public Sub TemporalesVaciaFacturasAlbaranesLineasRecibosYLibrosYDejaLosClientes()
        Db.Arrancar()
        ' Fills every column, as a client saved from the client form would have, so the later
        ' invoice can be issued to this client.
        Db.Exec("INSERT INTO Clientes (Codigo, Cuenta, Nombre, Apellido1, Apellido2, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN, MandatoRef, MandatoFecha, FP_Id, RIva_Id, CoIng_Id, dtCom, ImpAlbValor, NCopAlb, NCopFra, CliAsJuridica, ObservInt, ObservAlb, ObservFra) " &
                "VALUES ('000000001', 'Uno', 'Uno', '', '', '', '', '', '', '11111111H', '', '', '', '', '', '', '', '', '2026-01-01', 1, 1, 1, 0, 0, 1, 1, 1, '', '', '')")
        ' FraNum 1, together with Fra_Id 1 and Alb_Id 1 on the line below, links the invoice, the
        ' delivery note and the line.
        Db.Exec("INSERT INTO Albaranes (Numero, Fecha, Cl_Id, FraNum) VALUES (1, '2024-01-10', 1, 1)")
        Db.Exec("INSERT INTO Facturas (Numero, Fecha, Cl_Id) VALUES (1, '2024-01-10', 1)")
        Db.Exec("INSERT INTO Detalles (LineaAlb, LineaFra, Concepto, Fra_Id, Alb_Id) VALUES (1, 1, 'Linea', 1, 1)")
        Db.Exec("INSERT INTO Recibos (Numero, Cl_Id, Fra_Id, Importe) VALUES ('FRA 0001', 1, 1, 10)")
        Db.Exec("INSERT INTO LibIngresos (Numero, Cl_Id) VALUES ('1', 1)")
        ' The LIIva and LGIva rows point at the ledger entries inserted just before them.
        Db.Exec("INSERT INTO LIIva (LibIng_Id, Iva_Id) VALUES (1, 1)")
        Db.Exec("INSERT INTO LibGastos (Numero, Pr_Id) VALUES ('1', 1)")
        Db.Exec("INSERT INTO LGIva (LibGas_Id, Iva_Id) VALUES (1, 1)")
        Inicializar(Function(v) v.grpTemporales, Function(v) v.btnBorrarFTemporales)
        ' All eight temporary tables must be empty after clearing.
        For Each t In {"Albaranes", "Facturas", "Detalles", "Recibos", "LibIngresos", "LIIva", "LibGastos", "LGIva"}
            Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM " & t)))
        Next
        ' The client survives, so the new invoice below can be issued to it.
        Assert.Equal("Uno", Nombres("Clientes"))

        ' Con la conexion de nuevo, la factura nueva es la 1 y se guarda para el cliente que queda
        Reconectar()
        ' Same click-then-read pattern as Informes.Abrir, inside one Ui.Run.
        Dim f = Ui.Run(Function()
                           Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactFacturas.PerformClick()
                           Return Global.MDIFra.My.MyProject.Forms.frmFraFactura
                       End Function)
        ' When btnListClientes opens the client form, this handler presses its Aceptar item to
        ' choose the client.
        Ui.AlAbrir(Of frmFraFichaClientes)(Sub(c) Ui.Pulsar(c.ToolStrip1.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Aceptar")))
        Ui.Run(Sub()
                   f.btnListClientes.PerformClick()
                   CampanasTests.Escribir(f.dgvDetalles, "Concepto", 0, "Primera factura")
                   Ui.Pulsar(f.mnuFichaGuardar)
               End Sub)
        ' The new invoice gets Fra_Id 1 and Numero 1 and belongs to client 1, the only one left.
        Assert.Equal("1 1 1 Primera factura", String.Join(" ", Db.Tabla("SELECT Facturas.Fra_Id, Facturas.Numero, Facturas.Cl_Id, Detalles.Concepto FROM Facturas INNER JOIN Detalles ON Facturas.Fra_Id = Detalles.Fra_Id").Rows(0).ItemArray))
    End Sub

    ''' <summary>Contestar No no borra; sin casillas marcadas, tras confirmar, avisa y no borra.</summary>
    <Fact>
    Public Sub SinConfirmarOSinCasillasNoSeBorraNada()
        Db.Arrancar()
        Db.Exec("INSERT INTO Clientes (Codigo, Cuenta, Nombre) VALUES ('000000001', 'Uno', 'Uno')")
        EnVentana(Sub(f)
                      ' First pass: a box is ticked but the answer is No, so nothing is deleted.
                      f.chkClientes.Checked = True
                      Ui.Respuestas.Enqueue(DialogResult.No)
                      f.btnBorrarFEmpresa.PerformClick()
                      ' Second pass: no box is ticked and the answer is Yes, so the button warns
                      ' instead of deleting.
                      f.chkClientes.Checked = False
                      Ui.Respuestas.Enqueue(DialogResult.Yes)
                      f.btnBorrarFEmpresa.PerformClick()
                  End Sub)
        ' One question per click, followed by the warning after the second Yes.
        Assert.Equal({Confirmacion, Confirmacion, "No hay Ficheros seleccionados" & vbCrLf & vbCrLf & "Seleccione los Ficheros que desea Borrrar"}, Ui.Mensajes.ToArray())
        ' The client survives both clicks.
        Assert.Equal("Uno", Nombres("Clientes"))
    End Sub
End Class

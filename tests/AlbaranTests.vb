''' <summary>
''' Albaranes (frmFraAlbaran) y Facturar Albaranes (frmFraFacturarAlbaranes), y las reglas de
''' modSyroRex sobre albaranes: numeracion, FacturarAlbaran (totales y recibos) y QuitFacturarAlbaran.
''' </summary>
<Collection("Programa")>
Public Class AlbaranTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>Conecta y deja Iva 21 % (Rec 5,2), dos productos, una FP de 2 plazos y dos clientes.</summary>
    Private Sub Arrancar()
        Db.Arrancar()
        Db.Exec("INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec, Bloq) VALUES (2, 'General', 21, 5.2, 0)")
        Db.Exec("INSERT INTO Familias (Fam_Id, Nombre, Bloq) VALUES (2, 'Ferreteria', 0)")
        Db.Exec("INSERT INTO Productos (Prod_Id, Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES " &
                "(2, 'TOR000001', 'Tornillos', 1, 10, 0, 2, 2, 0), (3, 'TUE000001', 'Tuercas', 1, 2.5, 10, 2, 2, 0)")
        Db.Exec("INSERT INTO FP (FP_Id, Nombre, Plazos, PDias, MDias, DM, Bloq) VALUES (2, '30 y 60 dias', 2, 30, 30, 'D', 0)")
        For Each c In {New Object() {1, "CLI000001", "Ana Perez", 2, 1}, New Object() {2, "CLI000002", "Bar Luis", 1, 2}}
            Db.Exec("INSERT INTO Clientes (Cl_Id, Codigo, Cuenta, Nombre, Apellido1, Apellido2, Direccion, CodPostal, Poblacion, Provincia, NIF, " &
                    "Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN, MandatoRef, MandatoFecha, FP_Id, RIva_Id, CoIng_Id, dtCom, ImpAlbValor, " &
                    "NCopAlb, NCopFra, CliAsJuridica, ObservInt, ObservAlb, ObservFra) VALUES (@p0, @p1, @p2, @p2, '', '', 'Calle 1', '28001', " &
                    "'Madrid', 'Madrid', '12345678Z', '', '', '', '', '', '', '', '', '2024-01-01', @p3, @p4, 1, 0, 0, 1, 1, 1, '', 'obs alb', 'obs fra')", c)
        Next
        ' LIva se lee al conectar: se vuelve a leer con el Iva nuevo
        Ui.Run(Sub() AbrirBaseDatos())
    End Sub

''' <summary>
    ''' Pulsa el boton de la barra con ese Text. Bajo Mono, ToolStripItem.PerformClick no levanta el
    ''' ItemClicked de la barra, que es donde el programa atiende sus botones; un clic de raton si.
    ''' </summary>
    Public Shared Sub Pulsar(ByVal barra As ToolStrip, ByVal texto As String)
        Dim boton = barra.Items.Cast(Of ToolStripItem)().First(Function(b) b.Text = texto)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(barra, {New ToolStripItemClickedEventArgs(boton)})
    End Sub

    Private Function Ventana() As frmFraAlbaran
        Return Ui.Run(Function()
                          Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactAlbaranes.PerformClick()
                          Return Global.MDIFra.My.MyProject.Forms.frmFraAlbaran
                      End Function)
    End Function

    ''' <summary>El cliente se elige en su ficha (Tag "Salir"): la fila del codigo y Aceptar.</summary>
    Private Sub ElegirCliente(ByVal codigo As String)
        Ui.AlAbrir(Of frmFraFichaClientes)(Sub(f)
                                               For Each fila As DataGridViewRow In f.dgvList.Rows
                                                   If CStr(fila.Cells("Codigo").Value) = codigo Then f.dgvList.CurrentCell = fila.Cells("Codigo")
                                               Next
                                               Pulsar(f.ToolStrip1, "Aceptar")
                                           End Sub)
    End Sub

    ''' <summary>Hace de la ficha de productos (aun sin ventana): deja regProd y SelectItem y cierra.</summary>
    Private Sub ElegirProducto(ByVal prodId As Integer)
        Dim t = Db.Tabla("SELECT Productos.*, Familias.Nombre AS FNombre, Iva.Iva AS PIva FROM Productos INNER JOIN Familias ON Productos.Fam_Id = Familias.Fam_Id INNER JOIN Iva ON Iva.Iva_Id = Productos.Iva_Id WHERE Prod_Id = @p0", prodId).Rows(0)
        Ui.AlAbrir(Of frmFraFichaProductos)(Sub(f)
                                                regProd.Prod_Id = t("Prod_Id") : regProd.Codigo = t("Codigo") : regProd.Nombre = t("Nombre")
                                                regProd.Unidades = t("Unidades") : regProd.Precio = t("Precio") : regProd.Dto = t("Dto")
                                                regProd.Iva_Id = t("Iva_Id") : regProd.Iva = t("PIva") : regProd.Fam_Id = t("Fam_Id") : regProd.FNombre = t("FNombre")
                                                SelectItem = True
                                                f.Close()
                                            End Sub)
    End Sub

    ''' <summary>Hace del listado (aun sin ventana): deja regAlb con el numero y SelectItem y cierra.</summary>
    Private Sub ElegirAlbaran(ByVal numero As Integer)
        Ui.AlAbrir(Of frmFraListados)(Sub(f)
                                          regAlb.numero = numero
                                          SelectItem = True
                                          f.Close()
                                      End Sub)
    End Sub

    ''' <summary>Una linea de producto en la fila dada, con las unidades tecleadas.</summary>
    Private Sub Linea(ByVal f As frmFraAlbaran, ByVal fila As Integer, ByVal prodId As Integer, ByVal unidades As String)
        ElegirProducto(prodId)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", fila)
                   Pulsar(f.ToolStrip2, "Listado Productos")
                   f.dgvDetalles.CurrentCell = f.dgvDetalles("Unidades", fila)
                   f.dgvDetalles.BeginEdit(True)
                   f.dgvDetalles.EditingControl.Text = unidades
                   f.dgvDetalles.EndEdit()
               End Sub)
    End Sub

    <Fact>
    Public Sub NuevoAlbaranConClienteYLineasSeGuardaConSusTotales()
        Arrancar()
        Dim f = Ventana()
        Assert.Equal("00001", Ui.Run(Function() f.txtNumAlb.Text))
        Assert.Equal(15, Ui.Run(Function() f.dgvDetalles.Columns.Count))
        ElegirCliente("CLI000001")
        Ui.Run(Sub() f.btnListClientes.PerformClick())
        Linea(f, 0, 2, "3")
        Linea(f, 1, 3, "4")
        Assert.Equal("39,00", Ui.Run(Function() f.lblBaseImponible.Text))
        Ui.Run(Sub() Pulsar(f.ToolStrip1, "Guardar"))

        Dim a = Db.Tabla("SELECT * FROM Albaranes").Rows
        Assert.Equal(1, a.Count)
        Assert.Equal(1, a(0)("Numero"))
        Assert.Equal(0, a(0)("FraNum"))
        Assert.False(CBool(a(0)("Sel")) Or CBool(a(0)("Impr")))
        Assert.Equal(2, a(0)("FP_Id"))
        Assert.Equal(1, a(0)("RIva_Id"))
        Assert.Equal(39.0, a(0)("Base"))
        Assert.Equal(8.19, a(0)("CuotaIVA"))
        Assert.Equal(47.19, a(0)("Importe"))
        Dim d = Db.Tabla("SELECT * FROM Detalles ORDER BY LineaAlb").Rows
        Assert.Equal(2, d.Count)
        Assert.Equal("Tuercas", d(1)("Concepto"))
        Assert.Equal(9.0, d(1)("Importe"))
        Assert.True(IsDBNull(d(1)("Fra_Id")))
    End Sub
End Class

''' <summary>Facturacion > Campañas: la ventana de campañas y sus lineas en la factura.</summary>
<Collection("Programa")>
Public Class CampanasTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>Escribe en una celda como el usuario: entra en edicion, teclea y sale (CellEndEdit).</summary>
    Public Shared Sub Escribir(ByVal g As DataGridView, ByVal columna As String, ByVal fila As Integer, ByVal texto As String)
        g.CurrentCell = g(columna, fila)
        g.BeginEdit(True)
        g.EditingControl.Text = texto
        g.EndEdit()
    End Sub

    ''' <summary>
    ''' Abre Facturacion > Campañas (modal) y, ya abierta, hace lo que el usuario; la ventana se
    ''' cierra con Salir, o sin mas si algo falla, y el fallo sale en la prueba.
    ''' </summary>
    Public Shared Sub EnCampañas(ByVal accion As Action(Of frmFraCampañas))
        Dim fallo As Exception = Nothing
        Ui.AlAbrir(Of frmFraCampañas)(Sub(f)
                                          Try
                                              accion(f)
                                              Pulsar(f.mnuFichaSalir)
                                          Catch ex As Exception
                                              fallo = ex
                                              If Not f.IsDisposed Then f.Dispose()
                                          End Try
                                      End Sub)
        Ui.Run(Sub() Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactCampañas.PerformClick())
        If fallo IsNot Nothing Then Throw New Exception("En frmFraCampañas: " & fallo.ToString(), fallo)
    End Sub

    ''' <summary>Listado Productos en la fila: en la ficha de productos, su fila y Aceptar.</summary>
    Private Shared Sub ElegirProducto(ByVal f As frmFraCampañas, ByVal fila As Integer, ByVal nombre As String)
        Ui.AlAbrir(Of frmFraFichaProductos)(Sub(p)
                                                p.dgvList.CurrentCell = p.dgvList.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Nombre").Value) = nombre).Cells("Nombre")
                                                Pulsar(p.ToolStrip1.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Aceptar"))
                                            End Sub)
        f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", fila)
        Pulsar(f.mnuDetListProd)
    End Sub

    ''' <summary>
    ''' Antes de conectar (AbrirBaseDatos carga entonces los tipos de Iva): las filas 1 que el
    ''' crearia, un Iva General (21 %), la familia VARIOS y dos productos.
    ''' </summary>
    Private Shared Sub ArrancarConProductos()
        Db.Reset()
        Db.Exec("INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec, Bloq) VALUES (1, 'Exento', 0, 0, 1), (2, 'General', 21, 5.2, 0)")
        Db.Exec("INSERT INTO Familias (Fam_Id, Nombre, Bloq) VALUES (1, 'TEXT', 1), (2, 'VARIOS', 0)")
        Db.Exec("INSERT INTO Productos (Prod_Id, Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES " &
                "(1, 'TXT000000', 'TEXTO', 0, 0, 0, 1, 1, 1), (2, '000000001', 'Tornillos', 1, 10, 0, 2, 2, 0), (3, '000000002', 'Libros', 2, 12.5, 0, 2, 2, 0)")
        Db.Arrancar(reiniciar:=False)
    End Sub

    Private Function Lineas() As String
        Return String.Join("; ", Db.Tabla("SELECT Linea, Concepto, Importe FROM CDFra ORDER BY CDFra_Id").Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1) & " " & r(2)))
    End Function

    <Fact>
    Public Sub UnaCampañaNuevaSeGuardaConSusLineasEnOrden()
        ArrancarConProductos()
        EnCampañas(Sub(f)
                       Pulsar(f.mnuFichaNuevo)
                       f.txtNombre.Text = "Navidad"
                       f.txtDoc.Text = "F"
                       Escribir(f.dgvDetalles, "Concepto", 0, "Felices fiestas")
                       ElegirProducto(f, 1, "Tornillos")
                       Escribir(f.dgvDetalles, "Unidades", 1, "3")
                       Escribir(f.dgvDetalles, "Dto", 1, "10")
                       ElegirProducto(f, 2, "Libros")
                       Ui.Respuestas.Enqueue(DialogResult.Yes)
                       Pulsar(f.mnuFichaGuardar)
                   End Sub)
        Assert.Equal("Navidad F", CStr(Db.Valor("SELECT CONCAT(Nombre, ' ', Doc) FROM CFra")))
        ' Importe como la linea de la factura: 3 x 10,00 = 30,00 menos el 10 % = 27,00; 2 x 12,50 = 25,00
        Assert.Equal("1 Felices fiestas 0; 2 Tornillos 27; 3 Libros 25", Lineas())
        Assert.Equal("1 1 1 0 0 0; 2 2 2 3 10 10; 2 3 2 2 12,5 0", String.Join("; ", Db.Tabla("SELECT Fam_Id, Prod_Id, Iva_Id, Unidades, Precio, Dto FROM CDFra ORDER BY Linea").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray))))
    End Sub

    ''' <summary>Quitar una linea y guardar deja las demas numeradas en orden; Eliminar quita la campaña y sus lineas.</summary>
    <Fact>
    Public Sub ModificarRenumeraLasLineasYEliminarQuitaCabeceraYLineas()
        Db.Arrancar()
        Db.Exec("INSERT INTO CFra (Nombre, Doc) VALUES ('Navidad', 'F'), ('Verano', 'T')")
        For i = 1 To 3
            Db.Exec("INSERT INTO CDFra (CFra_Id, Linea, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id, Doc) VALUES (2, @p0, 1, 1, @p1, 0, 0, 0, 0, 1, 'T')", i, "Texto " & i)
        Next
        Dim nombre As String = Nothing
        EnCampañas(Sub(f)
                       f.dgvList.CurrentCell = f.dgvList("Nombre", 1)
                       f.TabControl1.SelectedIndex = 1
                       nombre = f.txtNombre.Text
                       f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", 0)
                       Pulsar(f.mnuDetEliminarFila)
                       Ui.Respuestas.Enqueue(DialogResult.Yes)
                       Pulsar(f.mnuFichaGuardar)
                   End Sub)
        Assert.Equal("Verano", nombre)
        Assert.Equal("1 Texto 2 0; 2 Texto 3 0", Lineas())

        EnCampañas(Sub(f)
                       f.dgvList.CurrentCell = f.dgvList("Nombre", 1)
                       Ui.Respuestas.Enqueue(DialogResult.Yes)
                       Pulsar(f.mnuFichaEliminar)
                   End Sub)
        Assert.Equal("Navidad", CStr(Db.Valor("SELECT GROUP_CONCAT(Nombre) FROM CFra")))
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM CDFra")))
        Assert.Equal({"¿Desea Guardar los cambios?", "¿Desea Eliminar la Campaña?"}, Ui.Mensajes.Skip(1).ToArray())
    End Sub

    ''' <summary>
    ''' En la factura, "Añadir Campañas Activas" añade las lineas de las campañas con Doc F o T (no
    ''' la de Doc vacio) y los totales las cuentan; "Listado de Campañas" añade la elegida.
    ''' </summary>
    <Fact>
    Public Sub LasLineasDeLaCampañaLleganALaFactura()
        ArrancarConProductos()
        Db.Exec("INSERT INTO CFra (Nombre, Doc) VALUES ('Navidad', 'F'), ('Verano', '')")
        Dim linea = "INSERT INTO CDFra (CFra_Id, Linea, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id, Doc) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, 'T')"
        Db.Exec(linea, 1, 1, 1, 1, "Felices fiestas", 0, 0, 0, 0, 1)
        Db.Exec(linea, 1, 2, 2, 2, "Tornillos", 3, 10, 10, 27, 2)
        Db.Exec(linea, 1, 3, 2, 3, "Libros", 2, 12.5, 0, 25, 2)
        Db.Exec(linea, 2, 1, 2, 2, "Tornillos", 1, 10, 0, 10, 2)
        Dim f = Ui.Run(Function()
                           Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactFacturas.PerformClick()
                           Return Global.MDIFra.My.MyProject.Forms.frmFraFactura
                       End Function)
        Dim lineas = Function() Ui.Run(Function() String.Join("; ", f.dgvDetalles.Rows.Cast(Of DataGridViewRow)().Where(Function(r) CStr(r.Cells("Concepto").Value & "") <> "").Select(Function(r) r.Cells("Concepto").Value & " " & r.Cells("Importe").Value)))
        Dim totales = Function() Ui.Run(Function() f.lblBaseImponible.Text & " " & f.lblIva.Text & " " & f.lblTotalFra.Text)

        Ui.Run(Sub() Pulsar(f.mnuDetProcCampañas))
        Assert.Equal("Felices fiestas ; Tornillos 27; Libros 25", lineas())
        Assert.Equal("52,00 10,92 62,92", totales())

        Listados.ElegirEnListado("Nombre", "Verano")
        Ui.Run(Sub() Pulsar(f.mnuDetListCampañas))
        Assert.Equal("Felices fiestas ; Tornillos 27; Libros 25; Tornillos 10", lineas())
        Assert.Equal("62,00 13,02 75,02", totales())
    End Sub
End Class

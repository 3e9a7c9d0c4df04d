''' <summary>La ventana de facturas (frmFraFactura): hacer, guardar, abrir y eliminar facturas.</summary>
<Collection("Programa")>
Public Class FacturaTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ' Tipos de Iva, formas de pago, familias, productos y clientes; las filas 1 son las que
    ' AbrirBaseDatos crearia (Exento, Contado, TEXT, TEXTO), para que al conectar carguen LIva.
    Private Sub Sembrar()
        Db.Reset()
        Db.Exec("INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec, Bloq) VALUES (1,'Exento',0,0,1),(2,'General',21,5.2,0),(3,'Reducido',10,1.4,0)")
        Db.Exec("INSERT INTO FP (FP_Id, Nombre, Plazos, PDias, MDias, DM, Bloq) VALUES (1,'Contado',1,0,0,'D',1),(2,'30-60-90',3,30,30,'D',0)")
        Db.Exec("INSERT INTO Familias (Fam_Id, Nombre, Bloq) VALUES (1,'TEXT',1),(2,'VARIOS',0)")
        Db.Exec("INSERT INTO Productos (Prod_Id, Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES " &
                "(1,'TXT000000','TEXTO',0,0,0,1,1,1),(2,'000000001','Tornillos',1,10,0,2,2,0),(3,'000000002','Libros',1,25,0,3,2,0)")
        Dim cli = "INSERT INTO Clientes (Codigo, Cuenta, Nombre, Apellido1, Apellido2, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN, MandatoRef, MandatoFecha, FP_Id, RIva_Id, CoIng_Id, dtCom, ImpAlbValor, NCopAlb, NCopFra, CliAsJuridica, ObservInt, ObservAlb, ObservFra) " &
                  "VALUES (@p0, @p1, @p1, '', '', 'Calle Mayor 1', '26001', 'LOGROÑO', 'LA RIOJA', '11111111H', '', '', '', '', 'BANCO', '', '', '', '2026-01-01', 2, @p2, 1, 0, 0, 1, 1, 1, '', '', '')"
        Db.Exec(cli, "000000001", "Cliente Normal", 1)
        Db.Exec(cli, "000000002", "Cliente Recargo", 2)
        Db.Arrancar(reiniciar:=False)
    End Sub

    ''' <summary>Abre Facturacion > Facturas como lo hace el usuario.</summary>
    Private Function Abrir() As frmFraFactura
        Return Ui.Run(Function()
                          Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactFacturas.PerformClick()
                          Return Global.MDIFra.My.MyProject.Forms.frmFraFactura
                      End Function)
    End Function

    ''' <summary>
    ''' Un clic en un boton de una barra: el clic del raton llega a ItemClicked de la barra, que es
    ''' lo que el programa maneja (PerformClick de Mono solo lanza Click del boton).
    ''' </summary>
    Public Shared Sub Pulsar(ByVal boton As ToolStripItem)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(boton.Owner, {New ToolStripItemClickedEventArgs(boton)})
    End Sub

    ''' <summary>El cliente se elige en su ficha (Tag "Salir"): fila del codigo y Aceptar.</summary>
    Private Sub ElegirCliente(ByVal f As frmFraFactura, ByVal codigo As String)
        Ui.AlAbrir(Of frmFraFichaClientes)(Sub(c)
                                               For Each fila As DataGridViewRow In c.dgvList.Rows
                                                   If CStr(fila.Cells("Codigo").Value) = codigo Then c.dgvList.CurrentCell = fila.Cells("Cuenta")
                                               Next
                                               Pulsar(c.ToolStrip1.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Aceptar"))
                                           End Sub)
        Ui.Run(Sub() f.btnListClientes.PerformClick())
    End Sub

    ''' <summary>Listado Productos en la fila dada; la ficha de productos elige el producto.</summary>
    Private Sub ElegirProducto(ByVal f As frmFraFactura, ByVal fila As Integer, ByVal prodId As Integer)
        Dim p = Db.Tabla("SELECT Productos.*, Iva.Iva AS PIva, Familias.Nombre AS FNombre FROM Productos INNER JOIN Iva ON Productos.Iva_Id = Iva.Iva_Id INNER JOIN Familias ON Productos.Fam_Id = Familias.Fam_Id WHERE Prod_Id = @p0", prodId).Rows(0)
        Ui.AlAbrir(Of frmFraFichaProductos)(Sub(x)
                                                regProd.Prod_Id = p("Prod_Id") : regProd.Codigo = p("Codigo") : regProd.Nombre = p("Nombre")
                                                regProd.Unidades = p("Unidades") : regProd.Precio = p("Precio") : regProd.Dto = p("Dto")
                                                regProd.Iva_Id = p("Iva_Id") : regProd.Iva = p("PIva") : regProd.Fam_Id = p("Fam_Id") : regProd.FNombre = p("FNombre")
                                                SelectItem = True
                                                x.Close()
                                            End Sub)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", fila)
                   Pulsar(f.mnuDetListProd)
               End Sub)
    End Sub

    ''' <summary>Escribe en una celda como el usuario: entra en edicion, teclea y sale.</summary>
    Private Sub Escribir(ByVal f As frmFraFactura, ByVal columna As String, ByVal fila As Integer, ByVal texto As String)
        Ui.Run(Sub()
                   f.dgvDetalles.CurrentCell = f.dgvDetalles(columna, fila)
                   If f.dgvDetalles.BeginEdit(True) Then
                       f.dgvDetalles.EditingControl.Text = texto
                       f.dgvDetalles.EndEdit()
                   End If
               End Sub)
    End Sub

    <Fact>
    Public Sub HacerYGuardarUnaFactura()
        Sembrar()
        Dim f = Abrir()
        Assert.Equal("00001", Ui.Run(Function() f.txtNumFra.Text))
        ElegirCliente(f, "000000001")
        Assert.Equal("Cliente Normal", Ui.Run(Function() f.txtCliNombre.Text))
        ElegirProducto(f, 0, 2)
        Escribir(f, "Unidades", 0, "3")
        ElegirProducto(f, 1, 3)
        Escribir(f, "Concepto", 2, "Gracias por su compra")
        Ui.Run(Sub() Pulsar(f.mnuFichaGuardar))
        Console.WriteLine(String.Join(" | ", Ui.Mensajes))
        Console.WriteLine(Ui.Run(Function() f.lblBaseImponible.Text & " " & f.lblIva.Text & " " & f.lblTotalFra.Text))
        Dim t = Db.Tabla("SELECT * FROM Detalles")
        For Each r As DataRow In t.Rows
            Console.WriteLine(String.Join(",", r.ItemArray))
        Next
        For Each r As DataRow In Db.Tabla("SELECT * FROM Facturas").Rows
            Console.WriteLine(String.Join(",", r.ItemArray))
        Next
        For Each r As DataRow In Db.Tabla("SELECT * FROM Recibos").Rows
            Console.WriteLine(String.Join(",", r.ItemArray))
        Next
    End Sub
End Class

''' <summary>El listado de seleccion (frmFraListados) abierto desde los botones de lista de las ventanas.</summary>
<Collection("Programa")>
Public Class ListadosTests
    Implements IDisposable

    ''' <summary>
    ''' Runs after every test in this class and closes the database the test worked on.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>
    ''' Clicks the menu entry and returns the first open MDI child of the requested type, so the
    ''' form is found among MDIFra's children.
    ''' </summary>
    Private Function Abrir(Of TForm As Form)(ByVal menu As Func(Of Global.MDIFra.MDIFra, ToolStripMenuItem)) As TForm
        Return Ui.Run(Function()
                          Dim m = Global.MDIFra.My.MyProject.Forms.MDIFra
                          menu(m).PerformClick()
                          Return m.MdiChildren.OfType(Of TForm)().First()
                      End Function)
    End Function

    <Fact>
    Public Sub EmitirFacturasElClienteElegidoEnLaListaLlenaLaCaja()
        Db.Arrancar()
        ' Two clients, so choosing code 000000002 shows that the chosen row reaches the form, not
        ' just the first row.
        Db.Exec("INSERT INTO Clientes (Codigo, Cuenta, Nombre) VALUES ('000000001', 'Ana Gomez', 'Ana'), ('000000002', 'Talleres Ruiz SL', 'Talleres')")
        Dim f = Abrir(Of frmFraEmiFras)(Function(m) m.mnuInfEmiFras)

        ' Queued before btnListClientes opens the list, naming the row the list must choose.
        Listados.ElegirEnListado("Codigo", "000000002")
        Ui.Run(Sub() f.btnListClientes.PerformClick())

        ' The text box receives the Cuenta of the chosen client.
        Assert.Equal("Talleres Ruiz SL", Ui.Run(Function() f.txtCliente.Text))
        ' regCli is loaded with the chosen client's id.
        Assert.Equal(CLng(Db.Valor("SELECT Cl_Id FROM Clientes WHERE Codigo = '000000002'")), regCli.Cl_Id)
    End Sub

    ''' <summary>
    ''' Un SelectItem que otra ventana dejo en True (los pickers de frmFraFactura no lo borran) no
    ''' debe leerse como eleccion cuando la lista se cierra sin elegir.
    ''' </summary>
    <Fact>
    Public Sub RecibosEstadoCerrarLaListaSinElegirDejaLaCaja()
        Db.Arrancar()
        Dim f = Abrir(Of frmFraRecibos)(Function(m) m.mnuFactRecibos)
        ' A first, real choice sets the box to Pendiente.
        Listados.ElegirEnListado("Nombre", "Pendiente")
        Ui.Run(Sub() f.btnListEstado.PerformClick())
        Assert.Equal("Pendiente", Ui.Run(Function() f.txtEstado.Text))

        Ui.Run(Sub()
                   ' Leaves regER and SelectItem as another window might: a different name and the
                   ' choice flag raised.
                   regER.Nombre = "Otro"
                   SelectItem = True
               End Sub)
        ' Passing Nothing as the value makes the list close without a choice.
        Listados.ElegirEnListado("Nombre", Nothing)
        Ui.Run(Sub() f.btnListEstado.PerformClick())

        ' The box keeps Pendiente instead of taking Otro from the stale regER.
        Assert.Equal("Pendiente", Ui.Run(Function() f.txtEstado.Text))
        ' SelectItem ends False after a list closes without a choice.
        Assert.False(SelectItem)
    End Sub

    ''' <summary>
    ''' QryDs (frmFraFactura: albaranes sin facturar del cliente) vale para una sola apertura, y su
    ''' fila, sin las columnas Observ*, Impr ni RIva_Id, da numero y fecha del albaran.
    ''' </summary>
    <Fact>
    Public Sub AlbaranesQryDsSirveUnaSolaVez()
        Db.Arrancar()
        Db.Exec("INSERT INTO Clientes (Cl_Id, Codigo, Cuenta) VALUES (1, '000000001', 'Ana Gomez'), (2, '000000002', 'Talleres Ruiz SL')")
        Db.Exec("INSERT INTO Albaranes (Numero, Fecha, Cl_Id, Importe, FraNum) VALUES (7, '2024-03-05', 1, 10, 0), (8, '2024-03-06', 2, 20, 0)")
        Dim filas As New List(Of Integer)
        ' Each opening records its row count, makes the first row's Numero cell current and
        ' accepts.
        Dim elegir = Sub(f As frmFraListados)
                         filas.Add(f.dgvListado.Rows.Count)
                         f.dgvListado.CurrentCell = f.dgvListado.Rows(0).Cells("Numero")
                         f.btnAceptar.PerformClick()
                     End Sub
        ' Two handlers, one for each of the two openings below; the row counts they record are
        ' compared at the end.
        Ui.AlAbrir(Of frmFraListados)(elegir)
        Ui.AlAbrir(Of frmFraListados)(elegir)
        Ui.Run(Sub()
                   ' QryDs restricts the list to client 2's delivery notes, so only note 8 is
                   ' shown.
                   Global.MDIFra.My.MyProject.Forms.frmFraListados.QryDs = "SELECT Albaranes.Sel,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Cuenta,Albaranes.Base,Albaranes.IVA,Albaranes.CuotaIVA,Albaranes.Importe,Albaranes.FraNum,Albaranes.FP_Id,Albaranes.Cl_Id FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id WHERE Albaranes.Cl_Id = 2"
                   Global.MDIFra.My.MyProject.Forms.frmFraListados.Listado = "Albaranes"
                   Global.MDIFra.My.MyProject.Forms.frmFraListados.ShowDialog()
               End Sub)
        ' Accepting raises SelectItem and loads regAlb with note 8, dated 6 March 2024.
        Assert.True(SelectItem)
        Assert.Equal(8L, regAlb.numero)
        Assert.Equal(New Date(2024, 3, 6), regAlb.fecha)

        Ui.Run(Sub()
                   ' QryDs is not set again, so this opening lists both notes and its first row is
                   ' note 7.
                   Global.MDIFra.My.MyProject.Forms.frmFraListados.Listado = "Albaranes"
                   Global.MDIFra.My.MyProject.Forms.frmFraListados.ShowDialog()
               End Sub)
        ' One row with the query and two without it.
        Assert.Equal({1, 2}, filas)
        Assert.Equal(7L, regAlb.numero)
    End Sub
End Class

''' <summary>
''' Datos de cobro comunes a Recibos y Remesas: la cuenta bancaria de la empresa, dos clientes con
''' IBAN, BIC y mandato, dos facturas y sus recibos (como los deja la factura), puestos por SQL; y
''' los clics que Mono no levanta con PerformClick.
''' </summary>
Public Module Cobros
    ''' <summary>
    ''' The current year, so seeded dates fall in this year and the month filters of the tests match
    ''' them.
    ''' </summary>
    Public ReadOnly Property Año As Integer
        Get
            Return Now.Year
        End Get
    End Property

    ''' <summary>
    ''' Builds a date in the current year; for example, F(3, 1) is 1 March.
    ''' </summary>
    Public Function F(ByVal mes As Integer, ByVal dia As Integer) As Date
        Return New Date(Año, mes, dia)
    End Function

    Public Sub Sembrar()
        ' The company bank account used for collections.
        Db.Exec("INSERT INTO CtaBanco (Banco, BIC, IBAN, SufijoRecibos) VALUES ('Banco Rioja', 'CAZRES2ZXXX', 'ES9121000418450200051332', '001')")
        ' Todas las columnas, como las deja la ficha de clientes
        Dim cli = "INSERT INTO Clientes (Codigo, Cuenta, Nombre, Apellido1, Apellido2, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN, MandatoRef, MandatoFecha, FP_Id, RIva_Id, CoIng_Id, dtCom, ImpAlbValor, NCopAlb, NCopFra, CliAsJuridica, ObservInt, ObservAlb, ObservFra) " &
                  "VALUES (@p0, @p1, @p1, '', '', @p2, '26001', 'LOGROÑO', 'LA RIOJA', @p3, '', '', '', '', @p4, @p5, @p6, @p7, @p8, 1, 1, 1, 0, 0, 1, 1, @p9, '', '', '')"
        ' The arguments fill @p0 to @p9 in order. @p1 fills both Cuenta and Nombre, and the last
        ' argument is CliAsJuridica: False for the person, True for the company.
        Db.Exec(cli, "000000001", "Ana Perez Gil", "Calle Mayor 1", "12345678Z", "Caixa", "CAIXESBBXXX", "ES7921000813610123456789", "MAND-0001", New Date(2023, 5, 10), False)
        Db.Exec(cli, "000000002", "Talleres Ebro SL", "Poligono Cantabria 7", "B26000000", "Santander", "BSCHESMMXXX", "ES6000491500051234567892", "MAND-0002", New Date(2022, 11, 2), True)
        ' Invoice 1 is 121, dated 1 March; invoice 2 is 250,50, dated 15 April.
        Db.Exec("INSERT INTO Facturas (Numero, Fecha, Cl_Id, Base, IVA, Importe, Sel, Impr, Conta) VALUES (1, @p0, 1, 100, 21, 121, 0, 0, 0), (2, @p1, 2, 207.02, 21, 250.5, 0, 0, 0)", F(3, 1), F(4, 15))
        Dim rec = "INSERT INTO Recibos (Numero, Cl_Id, Fra_Id, Importe, Lugar, Fecha, Vto, NPlazo, TPlazo, Sel, Impr, ER_Id, Obs) VALUES (@p0, @p1, @p2, @p3, 'LOGROÑO', @p4, @p5, @p6, @p7, 0, 0, 1, '')"
        ' Invoice 1 has one receipt for its whole 121, due 31 March.
        Db.Exec(rec, "FRA 0001", 1, 1, 121.0, F(3, 1), F(3, 31), 1, 1)
        ' Invoice 2 is split into two receipts of 125,25 (NPlazo 1 and 2 of TPlazo 2), due 15 May
        ' and 15 June: 125,25 × 2 = 250,50.
        Db.Exec(rec, "FRA 0002", 2, 2, 125.25, F(4, 15), F(5, 15), 1, 2)
        Db.Exec(rec, "FRA 0002", 2, 2, 125.25, F(4, 15), F(6, 15), 2, 2)
    End Sub

    Public Sub ClicCelda(ByVal dgv As DataGridView, ByVal columna As String, ByVal fila As Integer)
        ' CurrentCell is moved first, so the click handler sees the clicked row as current.
        dgv.CurrentCell = dgv(columna, fila)
        ' Calls the protected OnCellClick by reflection, raising CellClick with the column index
        ' and row as a real click would.
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dgv, New Object() {New DataGridViewCellEventArgs(dgv.Columns(columna).Index, fila)})
    End Sub

End Module

''' <summary>Facturacion > Recibos (frmFraRecibos).</summary>
<Collection("Programa")>
Public Class RecibosTests
    Implements IDisposable

    ''' <summary>
    ''' Runs after every test in this class and closes the database the test worked on.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    Private Function Abrir() As frmFraRecibos
        ' Every test starts from a freshly started database holding the Cobros data.
        Db.Arrancar()
        Cobros.Sembrar()
        Return Ui.Run(Function()
                          Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactRecibos.PerformClick()
                          Return Global.MDIFra.My.MyProject.Forms.frmFraRecibos
                      End Function)
    End Function

    <Fact>
    Public Sub MostrarEnseñaLosRecibosDeLasFacturasYFiltraPorCliente()
        Dim f = Abrir()
        Ui.Run(Sub() f.btnMostrar.PerformClick())
        ' All three receipts are shown: 121 + 125,25 + 125,25 = 371,50.
        Assert.Equal(3, Ui.Run(Function() f.dgvRecibos.RowCount))
        Assert.Equal("371,50", Ui.Run(Function() f.lblImporte.Text))
        ' Queued for btnListClientes, so the chosen client is Talleres Ebro SL, client 2.
        Listados.ElegirEnListado("Codigo", "000000002")
        Ui.Run(Sub()
                   f.btnListClientes.PerformClick()
                   f.chkCliente.Checked = True
                   f.btnMostrar.PerformClick()
               End Sub)
        ' Only the two receipts of client 2 remain.
        Assert.Equal(2, Ui.Run(Function() f.dgvRecibos.RowCount))
        Assert.Equal("Talleres Ebro SL", Ui.Run(Function() f.txtCliente.Text))
        ' Factura 2 con vencimiento en Junio: solo el segundo plazo
        Listados.ElegirEnListado("Numero", "2")
        Ui.Run(Sub()
                   f.btnListFacturas.PerformClick()
                   ' The client filter is switched off, so only the invoice and due-date filters
                   ' apply.
                   f.chkCliente.Checked = False
                   f.chkFactura.Checked = True
                   f.chkFechaVto.Checked = True
                   f.cmbEntrefechas.SelectedIndex = 9
                   f.btnMostrar.PerformClick()
               End Sub)
        ' Index 9 of the combo is Junio, as its text confirms.
        Assert.Equal("Junio", Ui.Run(Function() f.cmbEntrefechas.Text))
        ' Of invoice 2's receipts, only the one due 15 June passes: plazo 2, 125,25.
        Assert.Equal(1, Ui.Run(Function() f.dgvRecibos.RowCount))
        Assert.Equal(2, Ui.Run(Function() CInt(f.dgvRecibos("NPlazo", 0).Value)))
        Assert.Equal("125,25", Ui.Run(Function() f.lblImporte.Text))
        ' Messages starting with "La conexion" are left out; any other message fails the test.
        Assert.Empty(Ui.Mensajes.Where(Function(m) Not m.StartsWith("La conexion")))
    End Sub

    <Fact>
    Public Sub NuevoGuardaUnReciboManualDelClienteElegido()
        Dim f = Abrir()
        ' La ficha de clientes como listado (Tag = "Salir"): el usuario elige a Ana y pulsa Aceptar
        Ui.AlAbrir(Of frmFraFichaClientes)(Sub(c)
                                               ' Row 0 of the client list, which the checks below
                                               ' show is Ana Perez Gil (Cl_Id 1).
                                               c.dgvList.CurrentCell = c.dgvList("Cuenta", 0)
                                               Ui.Pulsar(c.ToolStrip1.Items.Cast(Of ToolStripItem).First(Function(b) b.Text = "Aceptar"))
                                           End Sub)
        ' Queued for mnuRecListER, which picks the receipt status.
        Listados.ElegirEnListado("Nombre", "Pendiente")
        Ui.Run(Sub()
                   ' Starts a new receipt, then opens the client picker and the status picker,
                   ' which the handler and the queued choice above answer.
                   Ui.Pulsar(f.mnuRecNuevo)
                   Ui.Pulsar(f.mnuRecListCliente)
                   Ui.Pulsar(f.mnuRecListER)
                   f.rNumero.Text = "MANUAL 0001"
                   f.rNPlazo.Text = "1"
                   f.rTPlazo.Text = "1"
                   f.rLugar.Text = "LOGROÑO"
                   f.rImporte.Text = "45,60"
                   ' Sin fechas no se guarda, y se avisa
                   Ui.Pulsar(f.mnuRecGuardar)
                   ' Day/month/year text in the current year, so the due date stored below equals
                   ' F(3, 10).
                   f.rFecha.Text = "10/02/" & Cobros.Año
                   f.rVto.Text = "10/03/" & Cobros.Año
                   ' The second save, now with both dates, stores the receipt.
                   Ui.Pulsar(f.mnuRecGuardar)
               End Sub)
        Assert.Equal("Ana Perez Gil", Ui.Run(Function() f.rCliNombre.Text))
        Dim t = Db.Tabla("SELECT * FROM Recibos WHERE Numero = 'MANUAL 0001'")
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(1, CInt(t.Rows(0)("Cl_Id")))
        ' Fra_Id 0: the manual receipt is not tied to any invoice.
        Assert.Equal(0, CInt(t.Rows(0)("Fra_Id")))
        ' "45,60", typed with a comma, is stored as 45.6.
        Assert.Equal(45.6, CDbl(t.Rows(0)("Importe")))
        Assert.Equal(Cobros.F(3, 10), CDate(t.Rows(0)("Vto")))
        ' Three seeded receipts plus the new one.
        Assert.Equal(4L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos")))
        ' The single message is the warning from the first save without dates.
        Assert.Single(Ui.Mensajes.Where(Function(m) Not m.StartsWith("La conexion")))
    End Sub

    <Fact>
    Public Sub NuevoFraListadoPreparaElReciboDeLaFacturaYLoGuarda()
        Dim f = Abrir()
        ' Two choices queued in order: invoice 2 for the invoice list opened by mnuRecNuevoFraL,
        ' then Pendiente for the status list.
        Listados.ElegirEnListado("Numero", "2")
        Listados.ElegirEnListado("Nombre", "Pendiente")
        ' Con otro recibo a la vista: el nuevo no lo sustituye
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   ' Receipt FRA 0001 becomes the active row before the new receipt is started.
                   Cobros.ClicCelda(f.dgvRecibos, "Numero", 0)
                   Ui.Pulsar(f.mnuRecNuevoFraL)
                   Ui.Pulsar(f.mnuRecListER)
               End Sub)
        ' The number, client and IBAN come from invoice 2 and its client, not from the active
        ' receipt.
        Assert.Equal("FRA 0002", Ui.Run(Function() f.rNumero.Text))
        Assert.Equal("Talleres Ebro SL", Ui.Run(Function() f.rCliNombre.Text))
        Assert.Equal("ES6000491500051234567892", Ui.Run(Function() f.rIBAN.Text))
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGuardar))
        ' The two seeded receipts of invoice 2 plus the new one.
        Assert.Equal(3L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos WHERE Fra_Id = 2")))
        ' The active receipt 1 keeps its number and amount.
        Assert.Equal("FRA 0001|121", String.Join("|", Db.Tabla("SELECT Numero, Importe FROM Recibos WHERE Rec_Id = 1").Rows(0).ItemArray))
        Assert.Empty(Ui.Mensajes.Where(Function(m) Not m.StartsWith("La conexion")))
    End Sub

    <Fact>
    Public Sub NuevoFraYNuevoDatPartenDelReciboElegidoEnLaLista()
        Dim f = Abrir()
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   ' Receipt 1 (FRA 0001) is the one both new receipts start from.
                   Cobros.ClicCelda(f.dgvRecibos, "Numero", 0)
                   Ui.Pulsar(f.mnuRecNuevoFra)
                   ' Only the plazo numbers change before the first save.
                   f.rNPlazo.Text = "2"
                   f.rTPlazo.Text = "2"
                   Ui.Pulsar(f.mnuRecGuardar)
                   ' Starts another receipt from the data on screen; only the number is changed.
                   Ui.Pulsar(f.mnuRecNuevoDat)
                   f.rNumero.Text = "MAN 0002"
                   Ui.Pulsar(f.mnuRecGuardar)
               End Sub)
        Dim t = Db.Tabla("SELECT Numero, Fra_Id, Cl_Id, NPlazo, Importe FROM Recibos WHERE Rec_Id > 3 ORDER BY Rec_Id")
        ' Taken from invoice 1: Fra_Id 1, client 1, plazo 2, amount 121, saved as Rec_Id 4.
        Assert.Equal("FRA 0001|1|1|2|121", String.Join("|", t.Rows(0).ItemArray))
        ' Same data with Fra_Id 0 and a new number, saved as Rec_Id 5.
        Assert.Equal("MAN 0002|0|1|2|121", String.Join("|", t.Rows(1).ItemArray))
        ' La lista se recarga con el mismo filtro: ya estan los dos nuevos
        Assert.Equal(5, Ui.Run(Function() f.dgvRecibos.RowCount))
    End Sub

    <Fact>
    Public Sub DuplicarYEliminarLosSeleccionadosYElReciboActivo()
        Dim f = Abrir()
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   ' Sel is set in the grid only; it is not saved.
                   f.dgvRecibos("Sel", 0).Value = True
                   ' The copy is stored with COP in front of the original number and Sel = 1, and
                   ' the grid reloads with 4 rows.
                   f.mnuDuplicarSel.PerformClick()
               End Sub)
        Assert.Equal(1L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos WHERE Numero = 'COPFRA 0001' AND Sel = 1")))
        Assert.Equal(4, Ui.Run(Function() f.dgvRecibos.RowCount))
        ' La copia vuelve marcada (la marca del original no se habia guardado): Eliminar Seleccion la quita
        Ui.Run(Sub() f.mnuEliminarSel.PerformClick())
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos WHERE Numero = 'COPFRA 0001'")))
        Ui.Run(Sub()
                   ' Row 0 is FRA 0001, which deleting the active receipt removes.
                   f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", 0)
                   f.mnuEliminarRecibo.PerformClick()
               End Sub)
        ' Only the two receipts of invoice 2 remain.
        Assert.Equal("FRA 0002,FRA 0002", String.Join(",", Db.Tabla("SELECT Numero FROM Recibos").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
        Assert.Equal(2, Ui.Run(Function() f.dgvRecibos.RowCount))
    End Sub

    <Fact>
    Public Sub ImpReciboPasaElReciboActivoAImpresos()
        Dim f = Abrir()
        ' Closes the preview as soon as it opens, so the print click can return.
        Ui.AlAbrir(Of PrintPreviewDialog)(Sub(d) d.Close())
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   ' Row 1 is the first receipt of invoice 2, Rec_Id 2.
                   f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", 1)
                   f.mnuImpRecibo.PerformClick()
               End Sub)
        Dim imp = Ui.Run(Function() Global.MDIFra.My.MyProject.Forms.frmFraImpresos)
        Assert.Equal("Recibos", imp.PrintDoc)
        ' The query handed to the printing form selects only the active receipt; running it
        ' returns exactly one row.
        Assert.EndsWith("WHERE Rec_Id = 2", imp.QryDs)
        Assert.Equal(1, Db.Tabla(imp.QryDs).Rows.Count)
    End Sub

    <Fact>
    Public Sub SeleccionadosImpresosYEstadoFiltranPorLoGuardadoEnLaLista()
        Dim f = Abrir()
        ' A second status with ER_Id 2, different from the ER_Id 1 on every seeded receipt.
        Db.Exec("INSERT INTO EstRec (ER_Id, Nombre) VALUES (2, 'Cobrado')")
        ' Queued for btnListInsEstado, which sets the status to insert.
        Listados.ElegirEnListado("Nombre", "Cobrado")
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   f.dgvRecibos("Sel", 0).Value = True
                   f.dgvRecibos("Impr", 1).Value = True
                   f.btnListInsEstado.PerformClick()
                   f.chkInsEstado.Checked = True
               End Sub)
        ' Con Insertar Estado marcado, un clic en la columna Estado pone el estado elegido
        Ui.Run(Sub()
                   ' Row 2 is FRA 0002 plazo 2; the event is a single left-button click on column
                   ' ERNombre.
                   Dim e As New DataGridViewCellMouseEventArgs(f.dgvRecibos.Columns("ERNombre").Index, 2, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                   ' Calls the protected OnCellMouseUp by reflection, raising CellMouseUp as a
                   ' real click would.
                   GetType(DataGridView).GetMethod("OnCellMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.dgvRecibos, New Object() {e})
                   ' El usuario pasa por las filas al marcar: cada cambio de fila deja la anterior en la tabla
                   For i = 0 To 2
                       f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", i)
                   Next
                   ' Returns to row 0, so row 2, the last one changed, is left as well.
                   f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", 0)
                   ' Saves the grid changes to the table; the filters below read them back from
                   ' the database.
                   f.btnGuardarList.PerformClick()
               End Sub)
        ' Each call ticks one filter, shows the list, then unticks it so the next filter applies
        ' alone, and returns Numero/NPlazo for each row.
        Dim lista = Function(chk As CheckBox) Ui.Run(Function()
                                                          chk.Checked = True
                                                          f.btnMostrar.PerformClick()
                                                          chk.Checked = False
                                                          Return String.Join(",", f.dgvRecibos.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Numero").Value & "/" & r.Cells("NPlazo").Value))
                                                      End Function)
        ' Only the Sel mark on row 0 was stored.
        Assert.Equal("FRA 0001/1", lista(f.chkSelec))
        ' Impr was set on row 1, the first receipt of invoice 2.
        Assert.Equal("FRA 0002/1", lista(f.chkImpresos))
        Listados.ElegirEnListado("Nombre", "Cobrado")
        Ui.Run(Sub() f.btnListEstado.PerformClick())
        ' Only receipt 3, plazo 2 of invoice 2, took the Cobrado status.
        Assert.Equal("FRA 0002/2", lista(f.chkEstado))
    End Sub
End Class

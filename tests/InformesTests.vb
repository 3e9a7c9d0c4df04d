''' <summary>
''' Informes: Detalles de Facturas (frmFraInformes), Emitir Albaranes (frmFraEmiAlb) y Emitir
''' Facturas (frmFraEmiFras), abiertas desde el menu Informes de MDIFra sobre facturas y albaranes
''' escritos por SQL antes de conectar (asi AbrirBaseDatos carga tambien el IVA del 21 %).
''' </summary>
<Collection("Programa")>
Public Class InformesTests
    Implements IDisposable

    ''' <summary>
    ''' Runs after every test in this class, whatever its outcome, and closes the database the test
    ''' worked on.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    <Fact>
    Public Sub DetallesDeFacturasDeUnProductoConSuTotal()
        ' Preparar resets and seeds the database before any window opens, so every figure asserted
        ' below comes from its fixed rows.
        Informes.Preparar()
        Dim f = Informes.Abrir(Function(m) m.mnuInfInformes, Function() Global.MDIFra.My.MyProject.Forms.frmFraInformes)
        ' Queued before the click on btnListProductos, so the list that click opens picks the row
        ' with Codigo 000000002, which is Martillo (Prod_Id 3).
        Listados.ElegirEnListado("Codigo", "000000002")
        Ui.Run(Sub()
                   f.btnListProductos.PerformClick()
                   f.chkProductos.Checked = True
                   f.btnMostrar.PerformClick()
               End Sub)
        ' Martillo appears in two invoice lines: 45 in invoice 1 (4 at 12,50 less 10 %) and 25 in
        ' invoice 2 (2 at 12,50). The total is 45 + 25 = 70,00, and the Tornillo line is left out.
        Assert.Equal("70,00", Ui.Run(Function() f.lblImporte.Text))
        ' Filas reads raw cell values, so the amounts come out as 45 and 25 without decimals.
        Assert.Equal({"1 Martillo 45", "2 Martillo 25"}, Informes.Filas(f.dgvInformes, "Numero", "Concepto", "Importe"))
    End Sub

    <Fact>
    Public Sub DetallesDeFacturasFiltraPorNumerosYFechas()
        Informes.Preparar()
        Dim f = Informes.Abrir(Function(m) m.mnuInfInformes, Function() Global.MDIFra.My.MyProject.Forms.frmFraInformes)
        Ui.Run(Sub()
                   f.chkNumFacturas.Checked = True
                   ' Only the start number is set. With 2, the filter keeps invoice 2, whose
                   ' single line is 25,00.
                   f.txtNumFraIni.Text = "2"
                   f.btnMostrar.PerformClick()
               End Sub)
        Assert.Equal("25,00", Ui.Run(Function() f.lblImporte.Text))
        Ui.Run(Sub()
                   ' The number filter is switched off first; otherwise it would still drop
                   ' invoice 1, and the March total could not include it.
                   f.chkNumFacturas.Checked = False
                   f.chkFechasFacturas.Checked = True
                   f.cmbEntrefechas.SelectedIndex = 6   ' Marzo
                   f.btnMostrar.PerformClick()
               End Sub)
        ' Invoice 1 is dated 10 March of the current year, so the month filter keeps it alone: 50
        ' + 45 = 95,00.
        Assert.Equal("95,00", Ui.Run(Function() f.lblImporte.Text))
        Assert.Equal({"1 Tornillo 50", "1 Martillo 45"}, Informes.Filas(f.dgvInformes, "Numero", "Concepto", "Importe"))
    End Sub

    <Fact>
    Public Sub EmitirAlbaranesGuardaLaMarcaYEmiteSoloLosSeleccionados()
        Informes.Preparar()
        Dim f = Informes.Abrir(Function(m) m.mnuInfEmiAlb, Function() Global.MDIFra.My.MyProject.Forms.frmFraEmiAlb)
        Ui.Run(Sub()
                   ' Lists the unbilled delivery notes before marking; row 1 is note 2, as the Sel
                   ' check below confirms.
                   f.btnMostrar.PerformClick()
                   Informes.Marcar(f.dgvFacturas, 1)
                   ' btnGuardarList writes the grid marks back to the table, and the next
                   ' assertion reads Sel from the database rather than from the grid.
                   f.btnGuardarList.PerformClick()
               End Sub)
        ' The total covers every listed note, not only the marked one: 12,10 + 6,05 = 18,15.
        Assert.Equal("18,15", Ui.Run(Function() f.lblImporte.Text))
        Assert.Equal(2, CInt(Db.Valor("SELECT Numero FROM Albaranes WHERE Sel = 1")))
        ' Se emiten en la vista previa: solo el albaran marcado, que queda impreso
        Ui.AlAbrir(Of PrintPreviewDialog)(Sub(d) d.Close())
        ' The preview handler was registered just before, so the dialog closes as soon as it opens
        ' and the click can return.
        Ui.Run(Sub() f.mnuImpEmitir.PerformClick())
        ' PrintDoc on the printing form names the report it was asked to print.
        Assert.Equal("EmiAlbaranes", Ui.Run(Function() Global.MDIFra.My.MyProject.Forms.frmFraImpresos.PrintDoc))
        ' Only note 2 ends with Impr = 1, so emitting printed the marked note and left note 1
        ' untouched.
        Assert.Equal({2}, Db.Tabla("SELECT Numero FROM Albaranes WHERE Impr = 1").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Numero"))).ToArray())
    End Sub

    <Fact>
    Public Sub EliminarAlbaranesSeleccionadosBorraElAlbaranYSusLineas()
        Informes.Preparar()
        Dim f = Informes.Abrir(Function(m) m.mnuInfEmiAlb, Function() Global.MDIFra.My.MyProject.Forms.frmFraEmiAlb)
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   ' Row 0 is note 1, whose line carries Alb_Id = 1.
                   Informes.Marcar(f.dgvFacturas, 0)
                   f.mnuEliminarSel.PerformClick()
               End Sub)
        ' Mensajes records every message shown, and Last is the question asked before deleting.
        Assert.StartsWith("¿Desea Eliminar los Albaranes Seleccionados?", Ui.Mensajes.Last())
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM Albaranes WHERE Numero = 1")))
        ' The note's lines go with it: the Tornillo line with Alb_Id 1 no longer exists.
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM Detalles WHERE Alb_Id = 1")))
        ' The total is recomputed over the remaining note 2 only, giving 6,05.
        Assert.Equal("6,05", Ui.Run(Function() f.lblImporte.Text))
    End Sub

    <Fact>
    Public Sub EmitirFacturasMuestraYEmiteLasSeleccionadasEnUnPdf()
        Informes.Preparar()
        Dim carpeta = IO.Path.Combine(IO.Path.GetTempPath(), "mdifra-informes")
        ' Deleting and recreating the folder leaves it empty, so the file list below holds only
        ' what this test wrote.
        If IO.Directory.Exists(carpeta) Then IO.Directory.Delete(carpeta, True)
        IO.Directory.CreateDirectory(carpeta)
        ' strDirectorio is pointed at the temporary folder, so the PDFs are written there.
        Ui.Run(Sub() strDirectorio = carpeta)
        Dim f = Informes.Abrir(Function(m) m.mnuInfEmiFras, Function() Global.MDIFra.My.MyProject.Forms.frmFraEmiFras)
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   Informes.Marcar(f.dgvFacturas, 0)
                   f.mnuImpEmitirPdfTodas.PerformClick()
               End Sub)
        ' Both invoices are listed: 114,95 + 30,25 = 145,20.
        Assert.Equal("145,20", Ui.Run(Function() f.lblImporte.Text))
        ' Only the marked invoice 1 produces a file.
        Assert.Equal({"FX0001.pdf"}, IO.Directory.GetFiles(carpeta).Select(Function(a) IO.Path.GetFileName(a)).ToArray())
        ' The mark on invoice 1 is also stored in the database.
        Assert.Equal({1}, Db.Tabla("SELECT Numero FROM Facturas WHERE Sel = 1").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Numero"))).ToArray())
    End Sub

    <Fact>
    Public Sub EliminarFacturasConSusAlbaranesYVencimientosOSinEllos()
        Informes.Preparar()
        ' El albaran 1 esta en la factura 1; la factura 2 tambien tiene un recibo
        Db.Exec("UPDATE Albaranes SET FraNum = 1 WHERE Numero = 1; UPDATE Detalles SET Fra_Id = 1 WHERE Alb_Id = 1")
        ' Invoice 2 gets a receipt of its own, so the second deletion has a receipt that must
        ' survive.
        Db.Exec("INSERT INTO Recibos (Numero,Cl_Id,Fra_Id,Importe,ER_Id) VALUES ('FRA 0002',2,2,30.25,1)")
        Dim f = Informes.Abrir(Function(m) m.mnuInfEmiFras, Function() Global.MDIFra.My.MyProject.Forms.frmFraEmiFras)
        Ui.Run(Sub()
                   ' Row 0 is invoice 1, which now holds delivery note 1 and the seeded receipt
                   ' FRA 0001.
                   f.btnMostrar.PerformClick()
                   Informes.Marcar(f.dgvFacturas, 0)
                   f.chkDelAlbaranes.Checked = True
                   f.chkDelVtos.Checked = True
                   ' With both boxes ticked, deleting invoice 1 also removes delivery note 1 with
                   ' its line and the receipt of invoice 1.
                   f.mnuEliminarSel.PerformClick()
                   ' After the first deletion the grid holds only invoice 2, so row 0 now refers
                   ' to it.
                   Informes.Marcar(f.dgvFacturas, 0)
                   f.chkDelAlbaranes.Checked = False
                   f.chkDelVtos.Checked = False
                   ' With both boxes cleared, invoice 2 is deleted but its receipt stays.
                   f.mnuEliminarSel.PerformClick()
               End Sub)
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM Facturas")))
        ' Note 2 was never linked to an invoice, so it survives.
        Assert.Equal({2}, Db.Tabla("SELECT Numero FROM Albaranes").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Numero"))).ToArray())
        ' The lines of both invoices and the line of note 1 are gone; only the Tornillo line of
        ' note 2 is left.
        Assert.Equal({"2 Tornillo"}, Db.Tabla("SELECT Alb_Id, Concepto FROM Detalles").Rows.Cast(Of DataRow)().Select(Function(r) r("Alb_Id") & " " & r("Concepto")).ToArray())
        ' The receipt of invoice 2 remains because chkDelVtos was off when it was deleted; the
        ' receipt of invoice 1 is gone.
        Assert.Equal({2}, Db.Tabla("SELECT Fra_Id FROM Recibos").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Fra_Id"))).ToArray())
    End Sub
End Class

''' <summary>Datos de las pruebas de Informes y Facturae, y como se abren sus ventanas.</summary>
Public Module Informes
    ''' <summary>
    ''' Facturas 1 (cliente 1, persona juridica: 100 tornillos a 0,50 y 4 martillos a 12,50 con un
    ''' 10 % de descuento, base 95, IVA 19,95, total 114,95, un recibo) y 2 (cliente 2, persona
    ''' fisica: 2 martillos, 30,25), y los albaranes 1 (12,10) y 2 (6,05) sin facturar.
    ''' </summary>
    Public Sub Preparar()
        ' The reset comes first, so the rows below, inserted with explicit ids (Iva 1 and 2, Cl_Id
        ' 1 and 2, Fra_Id 1 and 2, Alb_Id 1 and 2), cannot clash with earlier data.
        Db.Reset()
        ' Dates are built from YEAR(NOW()), so the month filters find invoice 1 in March, invoice
        ' 2 in May and the notes in June whatever the year. Note 1 is 20 Tornillos at 0,50 = 10 +
        ' 2,10 IVA = 12,10; note 2 is 10 at 0,50 = 5 + 1,05 = 6,05. Iva 1, family 1 and product 1
        ' (TEXTO) are seeded with Bloq = 1.
        Db.Exec("INSERT INTO Iva (Iva_Id,Nombre,Iva,Rec,Bloq) VALUES (1,'Exento',0,0,1),(2,'General',21,5.2,1);
INSERT INTO Familias (Fam_Id,Nombre,Bloq) VALUES (1,'TEXT',1),(2,'Ferreteria',0);
INSERT INTO Productos (Prod_Id,Codigo,Nombre,Unidades,Precio,Dto,Iva_Id,Fam_Id,Bloq) VALUES (1,'000000000','TEXTO',0,0,0,1,1,1),(2,'000000001','Tornillo',1,0.5,0,2,2,0),(3,'000000002','Martillo',1,12.5,0,2,2,0);
INSERT INTO Clientes (Cl_Id,Codigo,Cuenta,Nombre,Apellido1,Apellido2,Direccion,CodPostal,Poblacion,Provincia,NIF,Telefono1,Telefono2,WWW,Email,Banco,BIC,IBAN,MandatoRef,FP_Id,RIva_Id,CoIng_Id,dtCom,ImpAlbValor,NCopAlb,NCopFra,CliAsJuridica,ObservInt,ObservAlb,ObservFra) VALUES
(1,'000000001','Construcciones Rioja SL','Construcciones Rioja','SL','','C/ Mayor 1','26001','LOGROÑO','LA RIOJA','B26000001','','','','','','CAIXESBBXXX','ES9121000418450200051332','',1,1,1,0,1,1,1,1,'','',''),
(2,'000000002','Pérez García, Juan','Juan','Pérez','García','C/ Portales 2','26001','LOGROÑO','LA RIOJA','16000000A','','','','','','','','',1,1,1,0,1,1,1,0,'','','');
INSERT INTO Facturas (Fra_Id,Numero,Fecha,Cl_Id,Base,IVA,CuotaIVA,Ret,ImpRet,Importe,ObservFra,ObservFraImpr,Sel,Impr,Conta,FP_Id,RIva_Id) VALUES
(1,1,CONCAT(YEAR(NOW()),'-03-10'),1,95,21,19.95,0,0,114.95,'','',0,0,0,1,1),(2,2,CONCAT(YEAR(NOW()),'-05-20'),2,25,21,5.25,0,0,30.25,'','',0,0,0,1,1);
INSERT INTO Detalles (LineaAlb,LineaFra,Fam_Id,Prod_Id,Concepto,Unidades,Precio,Dto,Importe,Iva_Id,Fra_Id,Alb_Id,Doc) VALUES
(0,1,2,2,'Tornillo',100,0.5,0,50,2,1,NULL,'F'),(0,2,2,3,'Martillo',4,12.5,10,45,2,1,NULL,'F'),(0,1,2,3,'Martillo',2,12.5,0,25,2,2,NULL,'F'),
(1,0,2,2,'Tornillo',20,0.5,0,10,2,NULL,1,'A'),(1,0,2,2,'Tornillo',10,0.5,0,5,2,NULL,2,'A');
INSERT INTO Recibos (Numero,Cl_Id,Fra_Id,LibIng_Id,Importe,Lugar,Fecha,Vto,NPlazo,TPlazo,Sel,Impr,ER_Id,Obs) VALUES ('FRA 0001',1,1,0,114.95,'LOGROÑO',CONCAT(YEAR(NOW()),'-03-10'),CONCAT(YEAR(NOW()),'-04-10'),1,1,0,0,1,'');
INSERT INTO Albaranes (Alb_Id,Numero,Fecha,Cl_Id,Base,IVA,CuotaIVA,Importe,ObservAlb,ObservAlbImpr,ObservFra,Sel,Impr,FP_Id,RIva_Id,FraNum) VALUES
(1,1,CONCAT(YEAR(NOW()),'-06-01'),1,10,21,2.1,12.1,'','','',0,0,1,1,0),(2,2,CONCAT(YEAR(NOW()),'-06-15'),2,5,21,1.05,6.05,'','','',0,0,1,1,0);")
        ' Called only after the inserts, with reiniciar:=False, so start-up works on the rows just
        ' written.
        Db.Arrancar(reiniciar:=False)
        ' A new datCertificadoSys is assigned on every Preparar, so no test sees the one left by
        ' another.
        Ui.Run(Sub() CertificadoSys = New datCertificadoSys)
        ' Messages produced during start-up are dropped, so checks such as Ui.Mensajes.Last see
        ' only what the test caused.
        Ui.Mensajes.Clear()
    End Sub

    ''' <summary>Pulsa la opcion del menu Informes de MDIFra y devuelve la ventana que abre.</summary>
    Public Function Abrir(Of TForm)(ByVal opcion As Func(Of Global.MDIFra.MDIFra, ToolStripMenuItem), ByVal ventana As Func(Of TForm)) As TForm
        ' The click and the read of the form happen in one Ui.Run call, so the form returned is
        ' the one the click has just opened.
        Return Ui.Run(Function()
                          opcion(Global.MDIFra.My.MyProject.Forms.MDIFra).PerformClick()
                          Return ventana()
                      End Function)
    End Function

    ''' <summary>Marca la casilla Sel de la fila como el usuario con el raton: la celda queda en edicion.</summary>
    Public Sub Marcar(ByVal rejilla As DataGridView, ByVal fila As Integer)
        ' Moving CurrentCell first makes Sel the cell that BeginEdit opens.
        rejilla.CurrentCell = rejilla.Rows(fila).Cells("Sel")
        rejilla.BeginEdit(True)
        ' The value goes into the editing control, as a mouse click would put it, rather than into
        ' Cell.Value; it reaches the cell only when the edit is committed.
        CType(rejilla.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = True
        ' Marking the cell dirty raises CurrentCellDirtyStateChanged, so the form's handlers see
        ' the change. The method makes no Ui.Run call of its own, so every caller invokes it
        ' inside one.
        rejilla.NotifyCurrentCellDirty(True)
    End Sub

    ''' <summary>Las filas de la rejilla, cada una con los valores de las columnas dadas separados por un espacio.</summary>
    Public Function Filas(ByVal rejilla As DataGridView, ParamArray columnas() As String) As String()
        ' Uses the cell Value rather than its formatted text; CStr turns a Nothing value into an
        ' empty string.
        Return Ui.Run(Function() rejilla.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(" ", columnas.Select(Function(c) CStr(r.Cells(c).Value)))).ToArray())
    End Function
End Module

Imports System.Text.RegularExpressions

''' <summary>
''' Impresos (frmFraImpresos): cada documento como lo piden sus llamadores (los menus de MDIFra, o
''' los miembros PrintDoc/QryDs/Numero/Impresora y Show), leyendo el texto del PDF que sale por la
''' impresora PDFCreator (cups-pdf, en ~/PDF) o del que se guarda en la carpeta del programa.
''' </summary>
<Collection("Programa")>
Public Class ImpresosTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets this folder under the system temp path. The program writes its own PDF
    ''' files here.
    ''' </summary>
    Private ReadOnly carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "mdifra-impresos")

    Public Sub New()
        Db.Arrancar()
        ' The folder is emptied before each test, so the file-existence and empty-folder checks
        ' only see this test's output.
        If IO.Directory.Exists(carpeta) Then IO.Directory.Delete(carpeta, True)
        IO.Directory.CreateDirectory(carpeta)
        ' strDirectorio belongs to the program and is set on the UI thread; it is where the
        ' EmiFacturasPDF documents are written.
        Ui.Run(Sub() strDirectorio = carpeta)
        ' Ids are given explicitly so the products, invoice lines, receipts and remittance below
        ' can refer to them.
        Db.Exec("INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec) VALUES (21, 'General', 21, 5.2), (22, 'Reducido', 10, 1.4)")
        Db.Exec("INSERT INTO Familias (Fam_Id, Nombre, Nemo) VALUES (31, 'Ferreteria', 'FER')")
        Db.Exec("INSERT INTO Productos (Prod_Id, Codigo, Nombre, Precio, Dto, Iva_Id, Fam_Id) VALUES (41, 'P001', 'Tornillo', 100, 0, 21, 31), (42, 'P002', 'Tuerca', 10, 0, 22, 31)")
        ' ImpAlbValor is 0 for client 51 and 1 for client 52, which the delivery-note test relies
        ' on. Client 52 also has empty bank fields.
        Db.Exec("INSERT INTO Clientes (Cl_Id, Codigo, Cuenta, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Banco, BIC, IBAN, MandatoRef, ImpAlbValor) VALUES " &
                "(51, '000001', 'Zapateria Zaragoza', 'Calle Mayor 1', '50001', 'ZARAGOZA', 'ZARAGOZA', '11111111H', '976 000 111', 'Banco Z', 'ZZZZESMM', 'ES7620770024003102575766', 'MDTOZAP', 0), " &
                "(52, '000002', 'Almacenes Bilbao', 'Gran Via 2', '48001', 'BILBAO', 'VIZCAYA', 'B48000002', '944 000 222', '', '', '', '', 1)")
        ' Factura 7: 2 x 100 al 21 % y 10 x 10 al 10 %; factura 8: 50 al 21 %
        Db.Exec("INSERT INTO Facturas (Fra_Id, Numero, Fecha, Cl_Id, Base, CuotaIVA, Ret, ImpRet, Importe, ObservFraImpr, Sel, Impr, FP_Id, RIva_Id) VALUES " &
                "(61, 7, '2026-03-01', 52, 300, 52, 0, 0, 352, 'Gracias por su compra', 1, 0, 0, 1), (62, 8, '2026-03-02', 51, 50, 10.5, 0, 0, 60.5, '', 1, 0, 0, 1)")
        ' Invoice 61 gets two lines at different VAT rates: 2 x 100 = 200 with Iva_Id 21 and 10 x
        ' 10 = 100 with Iva_Id 22.
        Db.Exec("INSERT INTO Detalles (LineaFra, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id, Fra_Id, Doc) VALUES " &
                "(1, 41, 'Tornillo', 2, 100, 0, 200, 21, 61, 'F'), (2, 42, 'Tuerca', 10, 10, 0, 100, 22, 61, 'T'), (1, 41, 'Tornillo largo', 1, 50, 0, 50, 21, 62, 'F')")
        ' Both receipts have Rem_Id 81, the remittance inserted in the remittance test, and ER_Id
        ' 1, the receipt state shown in the listing.
        Db.Exec("INSERT INTO Recibos (Rec_Id, Numero, Cl_Id, Fra_Id, Importe, Lugar, Fecha, Vto, NPlazo, TPlazo, Sel, Impr, ER_Id, Rem_Id) VALUES " &
                "(71, 'FRA 0007', 52, 61, 352, 'LOGROÑO', '2026-03-01', '2026-04-01', 1, 1, 1, 0, 1, 81), (72, 'FRA 0008', 51, 62, 60.5, 'LOGROÑO', '2026-03-02', '2026-04-02', 1, 1, 1, 0, 1, 81)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

#Region "Ayudas"
    ''' <summary>
    ''' cups-pdf writes each printed job as a PDF under ~/PDF.
    ''' </summary>
    Private Shared ReadOnly CarpetaCups As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")

    ''' <summary>
    ''' Only invoices with Sel = True are listed, ordered by number, so invoice 7 comes before
    ''' invoice 8.
    ''' </summary>
    Private Const QryFacturas As String = "SELECT Facturas.Sel, Facturas.Impr, Facturas.Fra_Id, Facturas.Numero, Facturas.Fecha, Clientes.Cuenta, Facturas.Importe, Facturas.Cl_Id, Facturas.FP_Id FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id WHERE Facturas.Sel = True ORDER BY Facturas.Numero"
    ''' <summary>
    ''' The query ends without WHERE or ORDER BY so each test can append its own filter or order.
    ''' </summary>
    Private Const QryRecibos As String = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,Clientes.NIF,Clientes.BIC,Clientes.IBAN,Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,Recibos.Fra_Id FROM EstRec INNER JOIN (Recibos INNER JOIN Clientes ON Recibos.Cl_Id = Clientes.Cl_Id) ON Recibos.ER_Id = EstRec.ER_Id"

    Private Shared Function Pdfs(ByVal dir As String) As HashSet(Of String)
        ' An empty set is returned when the folder is missing, so the before-and-after comparison
        ' still works before the printer has created it.
        If Not IO.Directory.Exists(dir) Then Return New HashSet(Of String)
        Return New HashSet(Of String)(IO.Directory.GetFiles(dir, "*.pdf"))
    End Function

    Private Shared Function Cola() As Integer
        ' lpstat -o prints one line per job still queued on that printer.
        Dim p = Process.Start(New ProcessStartInfo("lpstat", "-o PDFCreator") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Counting the non-empty lines gives the number of pending jobs; 0 means the queue has
        ' finished.
        Dim n = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        p.WaitForExit()
        Return n
    End Function

    Public Shared Function Texto(ByVal pdf As String) As String
        ' -layout keeps columns on one line, so the tests can match rows with \s+ between fields.
        ' The trailing "-" sends the text to standard output instead of a file.
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        Dim s = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return s
    End Function

    ''' <summary>Hace la accion (en el hilo de interfaz) y devuelve el texto del PDF que la impresora deja en ~/PDF.</summary>
    Private Function Impreso(ByVal accion As Action) As String
        Dim antes = Pdfs(CarpetaCups)
        Ui.Run(accion)
        ' The loop polls every 100 ms for up to 15 seconds.
        Dim fin = Now.AddSeconds(15)
        Do
            Threading.Thread.Sleep(100)
            Dim nuevos = Pdfs(CarpetaCups).Except(antes).ToList()
            ' A new PDF alone is not enough, because it may still be being written. The loop waits
            ' until the queue is also empty. Texts of several files are joined with a form feed,
            ' the same separator pdftotext puts between pages.
            If nuevos.Count > 0 AndAlso Cola() = 0 Then Return String.Join(vbFormFeed, nuevos.Select(Function(f) Texto(f)))
        Loop While Now < fin
        Throw New Exception("La impresora no ha dejado ningun PDF")
    End Function

    ''' <summary>Como Impreso, pero la accion abre la vista previa: se pulsa su boton Imprimir y se cierra.</summary>
    Private Function Vista(ByVal accion As Action) As String
        Ui.AlAbrir(Of PrintPreviewDialog)(Sub(d)
                                              Dim barra = d.Controls.OfType(Of ToolBar)().First()
                                              ' OnButtonClick is protected on ToolBar, so
                                              ' reflection raises the click the user would make on
                                              ' its first button.
                                              GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(barra, {New ToolBarButtonClickEventArgs(barra.Buttons(0))})
                                              d.Close()
                                          End Sub)
        Return Impreso(accion)
    End Function

    ''' <summary>
    ''' QryDs and Numero are only assigned when given. Values from an earlier call stay on the
    ''' default instance, and Numero 0 means "not set".
    ''' </summary>
    Private Sub Pedir(ByVal doc As String, Optional ByVal qry As String = Nothing, Optional ByVal numero As Long = 0)
        Dim f = Global.MDIFra.My.MyProject.Forms.frmFraImpresos
        If qry IsNot Nothing Then f.QryDs = qry
        If numero <> 0 Then f.Numero = numero
        f.PrintDoc = doc
        ' Show, not ShowDialog: control returns at once, and printing then runs from the form
        ' itself.
        f.Show()
    End Sub

    Private Shared Function Menu() As MDIFra
        Return Global.MDIFra.My.MyProject.Forms.MDIFra
    End Function
#End Region

    <Fact>
    Public Sub ListadoDeClientesPorNombreDesdeElMenu()
        Dim s = Vista(Sub() Menu().mnuListadosClientesAlf.PerformClick())
        Assert.Contains("Listado de Clientes por Nombre", s)
        Assert.Matches("000002\s+Almacenes Bilbao\s+Gran Via 2\s+48001\s+BILBAO\s+B48000002", s)
        ' Ordered by name, client 52's name sorts before client 51's.
        Assert.True(s.IndexOf("Almacenes Bilbao") < s.IndexOf("Zapateria Zaragoza"))
    End Sub

    <Fact>
    Public Sub ListadosDeTablasDesdeElMenu()
        Dim s = Vista(Sub() Menu().mnuListadosClientesAgenda.PerformClick())
        Assert.Contains("Agenda de Clientes por Código", s)
        Assert.Matches("000001\s+Zapateria Zaragoza\s+Tel: 976 000 111", s)
        s = Vista(Sub() Menu().mnuListadosProductosAlf.PerformClick())
        Assert.Matches("P001\s+Tornillo\s+Ferreteria\s+100,00\s+0\s+21", s)
        Assert.True(s.IndexOf("Tornillo") < s.IndexOf("Tuerca"))
        s = Vista(Sub() Menu().mnuListadosIva.PerformClick())
        Assert.Matches("General\s+21,00\s+5,20", s)
        s = Vista(Sub() Menu().mnuListadosFP.PerformClick())
        Assert.Contains("Contado", s)
        s = Vista(Sub() Menu().mnuListadosFamilias.PerformClick())
        Assert.Matches("Ferreteria\s+FER", s)
    End Sub

    <Fact>
    Public Sub MandatoSepaEImpresosEnBlancoConLosDatosDeLaEmpresa()
        Dim s = Vista(Sub() Menu().mnuDocMandatoSEPACORE.PerformClick())
        Assert.Contains("Orden de domiciliación de adeudo directo SEPA CORE", s)
        Assert.Contains("Empresa Ejemplo Ap1 Ap2", s)
        Assert.Contains("Avda. de La Rioja, s/n", s)
        Assert.Matches("ES\d\d00072777888R", s)
        Assert.Contains("reembolso", s)
        s = Vista(Sub() Menu().mnuDocMandatoSEPAB2B.PerformClick())
        Assert.Contains("SEPA B2B", s)
        Assert.Contains("exclusivamente entre empresas", s)
        s = Vista(Sub() Menu().mnuDocFactura.PerformClick())
        Assert.Contains("FACTURA", s)
        Assert.Contains("Empresa Ejemplo Ap1 Ap2", s)
        Assert.Contains("Vencimientos", s)
        s = Vista(Sub() Menu().mnuDocOR.PerformClick())
        Assert.Contains("ORDEN DE REPARACIÓN", s)
    End Sub

    <Fact>
    Public Sub FacturaDesdeSuVentanaConLineasDesgloseDeIvaPorTipoYTotal()
        ' numero 7 selects invoice 61 (number 7) and its two lines.
        Dim s = Vista(Sub() Pedir("Factura", numero:=7))
        Assert.Contains("FACTURA", s)
        ' The invoice number is printed padded to four digits.
        Assert.Contains("Número : 0007", s)
        Assert.Contains("Almacenes Bilbao", s)
        Assert.Matches("P001\s+Tornillo\s+2,00\s+100,00\s+0\s+200,00\s+21", s)
        ' Per-rate breakdown: base 200 at 21 % gives a VAT amount of 42.
        Assert.Matches("200,00\s+21,00\s+42,00", s)
        ' Base 100 at 10 % gives a VAT amount of 10. Together they make 52, so the total is 300 +
        ' 52 = 352.
        Assert.Matches("100,00\s+10,00\s+10,00", s)
        ' With RIva_Id 1 the breakdown has no surcharge column.
        Assert.DoesNotMatch("% Rec", s)
        Assert.Matches("Total Factura\s+352,00 €", s)
        Assert.Contains("Trescientos cincuenta y dos euros", s)
        Assert.Contains("Gracias por su compra", s)
        ' One instance of one, due one month after the invoice date, for the full 352.
        Assert.Matches("01/04/2026\s+1/1\s+352,00", s)
        ' Printing marks the invoice as printed in the database.
        Assert.True(CBool(Db.Valor("SELECT Impr FROM Facturas WHERE Numero = 7")))
    End Sub

    <Fact>
    Public Sub ConRecargoDeEquivalenciaElDesgloseLlevaElRecargoDeCadaTipo()
        ' With RIva_Id 2 the same invoice prints the surcharge of each rate.
        Db.Exec("UPDATE Facturas SET RIva_Id = 2 WHERE Numero = 7")
        Dim s = Vista(Sub() Pedir("Factura", numero:=7))
        Assert.Contains("% Rec", s)
        ' 200 at a 5,20 % surcharge gives 10,40.
        Assert.Matches("200,00\s+21,00\s+42,00\s+5,20\s+10,40", s)
        ' 100 at a 1,40 % surcharge gives 1,40.
        Assert.Matches("100,00\s+10,00\s+10,00\s+1,40\s+1,40", s)
    End Sub

    <Fact>
    Public Sub EmitirFacturasEnPdfIndividualEscribeUnArchivoPorFacturaYLasMarcaImpresas()
        ' No preview or printer here: the files are written straight into carpeta, named FX plus
        ' the four-digit number.
        Ui.Run(Sub() Pedir("EmiFacturasPDFIndividual", QryFacturas))
        Dim s7 = Texto(IO.Path.Combine(carpeta, "FX0007.pdf"))
        Dim s8 = Texto(IO.Path.Combine(carpeta, "FX0008.pdf"))
        Assert.Contains("0007", s7)
        Assert.Contains("Almacenes Bilbao", s7)
        Assert.Contains("352,00", s7)
        ' Each file holds only its own invoice, so the other client's name is absent.
        Assert.DoesNotContain("Zapateria", s7)
        Assert.Contains("0008", s8)
        Assert.Contains("Zapateria Zaragoza", s8)
        Assert.Matches("Total Factura\s+60,50 €", s8)
        ' Invoice 8 belongs to client 51, whose bank name appears as the direct-debit bank.
        Assert.Contains("Domiciliación : Banco Z", s8)
        Assert.Equal(2L, CLng(Db.Valor("SELECT COUNT(*) FROM Facturas WHERE Impr = True")))
    End Sub

    <Fact>
    Public Sub EmitirFacturasEnUnPdfOPorImpresoraYLaInstanciaGuardaLaImpresora()
        Ui.Run(Sub() Pedir("EmiFacturasPDFTodas", QryFacturas))
        ' All selected invoices go into one file named after the first and last numbers.
        Dim todas = Texto(IO.Path.Combine(carpeta, "FX0007-0008.pdf"))
        Assert.Contains("Almacenes Bilbao", todas)
        Assert.Contains("Zapateria Zaragoza", todas)
        ' Two pages carry "Total Factura", one per invoice.
        Assert.Equal(2, todas.Split(vbFormFeed).Count(Function(p) p.Contains("Total Factura")))
        ' EmiFacturas con Impresora "PDFCreator"; la siguiente llamada, sin ponerla, la conserva
        IO.File.Delete(IO.Path.Combine(carpeta, "FX0007-0008.pdf"))
        Ui.Run(Sub() Global.MDIFra.My.MyProject.Forms.frmFraImpresos.Impresora = "PDFCreator")
        ' The ListFacturas call below opens a preview; this handler closes it without printing.
        Ui.AlAbrir(Of PrintPreviewDialog)(Sub(d) d.Close())
        Ui.Run(Sub() Pedir("ListFacturas", QryFacturas))
        Ui.Run(Sub() Pedir("EmiFacturas", QryFacturas))
        ' The file written again proves the second call ran even though the previous file was
        ' deleted.
        Assert.True(IO.File.Exists(IO.Path.Combine(carpeta, "FX0007-0008.pdf")))
        ' Both invoices reach the printer queue and come back as one job's text.
        Dim s = Impreso(Sub() Pedir("EmiFacturasImpresora", QryFacturas))
        Assert.Contains("Almacenes Bilbao", s)
        Assert.Contains("Zapateria Zaragoza", s)
    End Sub

    <Fact>
    Public Sub ListadosDeFacturasAlbaranesYRecibosConSuTotal()
        Dim s = Vista(Sub() Pedir("ListFacturas", QryFacturas))
        Assert.Matches("0007\s+01/03/2026\s+Almacenes Bilbao\s+352,00", s)
        ' The footer counts the two selected invoices and adds 352 + 60,50 = 412,50.
        Assert.Matches("Facturas : 2\s+412,50", s)
        ' Delivery note 3 points to invoice 8 through FraNum, and both numbers are printed padded
        ' to four digits.
        Db.Exec("INSERT INTO Albaranes (Alb_Id, Numero, Fecha, Cl_Id, Importe, FraNum, Sel, Impr) VALUES (91, 3, '2026-02-01', 51, 121, 8, 1, 0)")
        s = Vista(Sub() Pedir("ListAlbaranes", "SELECT Albaranes.Sel, Albaranes.Impr, Albaranes.Alb_Id, Albaranes.Numero, Albaranes.Fecha, Clientes.Cuenta, Albaranes.Importe, Albaranes.FraNum, Albaranes.Cl_Id, Albaranes.FP_Id FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id ORDER BY Albaranes.Numero"))
        Assert.Matches("0003\s+01/02/2026\s+Zapateria Zaragoza\s+0008\s+121,00", s)
        s = Vista(Sub() Pedir("ListRecibos", QryRecibos & " ORDER BY Recibos.Vto"))
        ' Pendiente is the name of state ER_Id 1, which the query joins in from EstRec.
        Assert.Matches("FRA 0007\s+1/1\s+Almacenes Bilbao\s+01/03/2026\s+01/04/2026\s+Pendiente\s+352,00", s)
        Assert.Matches("Recibos : 2\s+412,50", s)
    End Sub

    <Fact>
    Public Sub EmitirAlbaranesValoradoSegunElClienteYMarcados()
        ' Note 91 is for client 52, who wants it valued, and note 92 for client 51, who does not.
        ' Each gets one line.
        Db.Exec("INSERT INTO Albaranes (Alb_Id, Numero, Fecha, Cl_Id, Base, CuotaIVA, Importe, ObservAlbImpr, Sel, Impr, RIva_Id, FraNum) VALUES (91, 3, '2026-02-01', 52, 100, 21, 121, 'Entregar por la tarde', 1, 0, 1, 0), (92, 4, '2026-02-02', 51, 50, 10.5, 60.5, '', 1, 0, 1, 0)")
        Db.Exec("INSERT INTO Detalles (LineaAlb, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id, Alb_Id, Doc) VALUES (1, 41, 'Tornillo', 1, 100, 0, 100, 21, 91, 'A'), (1, 41, 'Tornillo largo', 1, 50, 0, 50, 21, 92, 'A')")
        Dim s = Vista(Sub() Pedir("EmiAlbaranes", "SELECT Albaranes.Alb_Id, Albaranes.Numero FROM Albaranes WHERE Albaranes.Sel = True ORDER BY Albaranes.Numero"))
        ' Splitting on the form feed gives one page per delivery note, in number order.
        Dim paginas = s.Split(vbFormFeed)
        Assert.Contains("ALBARÁN", paginas(0))
        Assert.Matches("P001\s+Tornillo\s+1,00\s+100,00\s+0\s+100,00\s+21", paginas(0))
        Assert.Matches("Total Albarán\s+121,00 €", paginas(0))
        Assert.Contains("Entregar por la tarde", paginas(0))
        ' Zapateria no lo quiere valorado: sin precios ni totales
        Assert.Matches("P001\s+Tornillo largo\s+1,00", paginas(1))
        Assert.DoesNotContain("50,00", paginas(1))
        Assert.Equal(2L, CLng(Db.Valor("SELECT COUNT(*) FROM Albaranes WHERE Impr = True")))
    End Sub

    <Fact>
    Public Sub RecibosConImporteEnLetraYMarcadosImpresos()
        ' Only receipt 72 is selected, so only it is printed and marked.
        Dim s = Vista(Sub() Pedir("Recibos", QryRecibos & " WHERE Rec_Id = 72"))
        Assert.Contains("FRA 0008", s)
        Assert.Contains("60,50 €", s)
        ' 60,50 is written out in Spanish words as euros and cents.
        Assert.Contains("Sesenta euros con cincuenta céntimos", s)
        Assert.Contains("ES7620770024003102575766", s)
        Assert.Contains("Zapateria Zaragoza", s)
        Assert.Contains("Empresa Ejemplo Ap1 Ap2", s)
        Assert.Equal(1L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos WHERE Impr = True")))
        Assert.True(CBool(Db.Valor("SELECT Impr FROM Recibos WHERE Rec_Id = 72")))
    End Sub

    <Fact>
    Public Sub RemesaDelBancoConYSinLasCuentasDeLosClientes()
        Db.Exec("INSERT INTO CtaBanco (CtaBanco_Id, Banco, BIC, IBAN, SufijoRecibos) VALUES (1, 'Banco Empresa', 'EMPRESMM', 'ES9121000418450200051332', '001')")
        ' Remittance 81 holds both receipts: NumRec 2 and 352 + 60,50 = 412,5.
        Db.Exec("INSERT INTO Remesas (Rem_Id, Numero, NumRec, Importe, CtaBanco_Id, FechaCreacion, FechaVto, Servicio, ER_Id) VALUES (81, 'REM20260301', 2, 412.5, 1, '2026-03-01 10:00:00', '2026-04-01', 'CORE', 1)")
        Dim s = Vista(Sub() Pedir("BancoRemesa", numero:=81))
        Assert.Contains("Remesa de Recibos Nº REM20260301", s)
        Assert.Contains("ES9121000418450200051332", s)
        Assert.Matches("01/04/2026\s+FRA 0007\s+1/1\s+Almacenes Bilbao\s+B48000002\s+352,00", s)
        Assert.Matches("Recibos : 2\s+412,50", s)
        ' The plain remittance shows the company account but not the clients' IBANs;
        ' BancoRemesaCta adds them with each mandate reference.
        Assert.DoesNotContain("ES7620770024003102575766", s)
        s = Vista(Sub() Pedir("BancoRemesaCta", numero:=81))
        Assert.Contains("IBAN ES7620770024003102575766", s)
        Assert.Contains("Mandato MDTOZAP", s)
    End Sub

    <Fact>
    Public Sub UnListadoLargoSigueEnMasPaginasRepitiendoLaCabecera()
        For i = 1 To 90
            ' Codes are 430000 plus three digits (nine digits in all), passed as parameters @p0
            ' and @p1.
            Db.Exec("INSERT INTO Clientes (Codigo, Cuenta, Poblacion) VALUES (@p0, @p1, 'SORIA')", "430000" & Format(i, "000"), "Cliente " & Format(i, "000"))
        Next
        ' Pages that hold only whitespace, such as the one after a trailing form feed, are dropped
        ' before counting.
        Dim paginas = Vista(Sub() Menu().mnuListadosClientes.PerformClick()).Split(vbFormFeed).Where(Function(p) p.Trim() <> "").ToList()
        Assert.True(paginas.Count >= 2)
        ' The column header is repeated on every page.
        Assert.All(paginas, Sub(p) Assert.Matches("Código\s+Nombre\s+Dirección", p))
        Assert.Matches("430000090\s+Cliente 090\s+SORIA", paginas.Last())
        ' Rows start with a 6-digit or 9-digit code: the 2 clients seeded with 6-digit codes plus
        ' the 90 inserted here make 92. Five-digit postal codes do not match.
        Assert.Equal(92, Regex.Matches(String.Join("", paginas), "^\s*\d{6}(\d{3})?\s", RegexOptions.Multiline).Count)
    End Sub

    <Fact>
    Public Sub SinFacturasSeleccionadasNoImprimeNada()
        ' Emitir antes de Mostrar: QryDs es Nothing
        Ui.Run(Sub() Pedir("EmiFacturasPDFTodas", Nothing))
        Assert.Contains("No hay datos que imprimir", Ui.Mensajes)
        ' No file is created in the program folder, and no invoice is marked as printed.
        Assert.Empty(IO.Directory.GetFiles(carpeta))
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM Facturas WHERE Impr = True")))
    End Sub
End Class

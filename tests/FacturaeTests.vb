Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml

''' <summary>
''' Factura electronica: Seleccionar Certificado (frmFraSelCerificado) y "Emitir Facturas Sel. -
''' Facturae" de Emitir Facturas, que escribe FX0001.xml y, con certificado, FX0001_f.xsig firmado.
''' </summary>
<Collection("Programa")>
Public Class FacturaeTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, made unique by a new GUID, because xUnit
    ''' builds a fresh instance for every test and Dispose deletes it afterwards.
    ''' </summary>
    Private ReadOnly carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "mdifra-facturae-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Runs after every test: it closes the database and removes the output folder with all the XML
    ''' and xsig files written into it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
        If IO.Directory.Exists(carpeta) Then IO.Directory.Delete(carpeta, True)
    End Sub

    ''' <summary>
    ''' Certificate files are read from the tests folder under the root that Db.Raiz returns, so the
    ''' tests do not depend on the working directory.
    ''' </summary>
    Private Shared Function Pfx(ByVal nombre As String) As String
        Return IO.Path.Combine(Db.Raiz(), "tests", nombre)
    End Function

    ' Emitir Facturas con las facturas dadas marcadas; los archivos van a la carpeta de la prueba.
    Private Function EmitirFacturas(ByVal certificado As String, ByVal contraseña As String, ParamArray filas() As Integer) As frmFraEmiFras
        ' The folder must exist before emitting, and strDirectorio is set on the UI thread so that
        ' the form writes FX*.xml there.
        IO.Directory.CreateDirectory(carpeta)
        Ui.Run(Sub() strDirectorio = carpeta)
        Dim f = Informes.Abrir(Function(m) m.mnuInfEmiFras, Function() Global.MDIFra.My.MyProject.Forms.frmFraEmiFras)
        If certificado IsNot Nothing Then
            ' The handler is registered before the menu click that opens the dialog. It chooses
            ' rdbSelector2, fills in the file path and password, and presses Aceptar. If the
            ' dialog is still open after Aceptar, as it is with a bad password, Cancelar closes it
            ' so the test does not hang.
            Ui.AlAbrir(Of frmFraSelCerificado)(Sub(d)
                                                   d.rdbSelector2.Checked = True
                                                   d.txtCertNombre.Text = Pfx(certificado)
                                                   d.txtCertContraseña.Text = contraseña
                                                   d.btnAceptar.PerformClick()
                                                   If Not d.IsDisposed Then d.btnCancelar.PerformClick()
                                               End Sub)
            Ui.Run(Sub() f.mnuImpSelCertificado.PerformClick())
        End If
        ' Mostrar must fill dgvFacturas before the rows can be marked. Each value in filas is a
        ' grid row index, so 0 and 1 produce FX0001 and FX0002.
        Ui.Run(Sub()
                   f.btnMostrar.PerformClick()
                   For Each i In filas
                       Informes.Marcar(f.dgvFacturas, i)
                   Next
                   f.mnuImpEmitirFacturae.PerformClick()
               End Sub)
        Return f
    End Function

    Private Function Archivo(ByVal nombre As String) As String
        Return IO.Path.Combine(carpeta, nombre)
    End Function

    Private Shared Function Firmado(ByVal ruta As String) As XmlDocument
        ' PreserveWhitespace keeps the exact text that was signed. If whitespace were reformatted
        ' on load, the digests would no longer match and a valid signature would fail.
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.Load(ruta)
        Return doc
    End Function

    ''' <summary>
    ''' Only the first Signature element in the XMLDSig namespace is checked. The True argument
    ''' verifies the signature alone, without building or validating the certificate chain.
    ''' </summary>
    Private Shared Function FirmaValida(ByVal doc As XmlDocument, ByVal cert As X509Certificate2) As Boolean
        Dim firma As New SignedXml(doc)
        firma.LoadXml(CType(doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), XmlElement))
        Return firma.CheckSignature(cert, True)
    End Function

    <Fact>
    Public Sub ConElPfxElegidoFacturaeEscribeElXmlYElXsigFirmadoDeCadaFactura()
        Informes.Preparar()
        EmitirFacturas("prueba.pfx", "1234", 0, 1)
        Assert.Empty(Ui.Mensajes)
        Dim cert As New X509Certificate2(Pfx("prueba.pfx"), "1234")
        For Each n In {"0001", "0002"}
            Assert.True(IO.File.Exists(Archivo("FX" & n & ".xml")))
            Dim doc = Firmado(Archivo("FX" & n & "_f.xsig"))
            Assert.True(FirmaValida(doc, cert))
            ' The base64 X509Certificate embedded in the signature is decoded and compared by
            ' thumbprint, which proves that the signing certificate is the one chosen from the
            ' pfx.
            Assert.Equal(cert.Thumbprint, New X509Certificate2(Convert.FromBase64String(doc.GetElementsByTagName("X509Certificate", SignedXml.XmlDsigNamespaceUrl)(0).InnerText)).Thumbprint)
        Next
        ' Emitting also marks the invoice as printed in the database, here for the second invoice.
        Assert.True(CBool(Db.Valor("SELECT Impr FROM Facturas WHERE Numero = 2")))
    End Sub

    <Fact>
    Public Sub LaFirmaEsXadesBesConLaPoliticaFacturaeYFallaSiSeCambiaUnImporte()
        Informes.Preparar()
        EmitirFacturas("prueba.pfx", "1234", 0)
        Dim doc = Firmado(Archivo("FX0001_f.xsig"))
        Dim ns As New XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl)
        ns.AddNamespace("xades", "http://uri.etsi.org/01903/v1.3.2#")
        ' Enveloped en el elemento raiz: la referencia "" con la transformacion enveloped-signature
        Assert.Equal("Facturae", doc.SelectSingleNode("/*/ds:Signature", ns).ParentNode.LocalName)
        ' An empty URI means the whole document is signed. The enveloped-signature transform
        ' excludes the Signature element itself from that digest.
        Assert.NotNull(doc.SelectSingleNode("//ds:Reference[@URI='']/ds:Transforms/ds:Transform[@Algorithm='" & SignedXml.XmlDsigEnvelopedSignatureTransformUrl & "']", ns))
        Dim propiedades = doc.SelectSingleNode("//xades:SignedProperties", ns)
        ' The SignedProperties block must be covered by its own reference, found by its Id and the
        ' XAdES SignedProperties type, for the signature to count as XAdES-BES.
        Assert.NotNull(doc.SelectSingleNode("//ds:Reference[@URI='#" & propiedades.Attributes("Id").Value & "'][@Type='http://uri.etsi.org/01903#SignedProperties']", ns))
        ' The policy hash is compared against a fixed expected value.
        Assert.Equal("Ohixl6upD6av8N7pEvDABhEL6hM=", propiedades.SelectSingleNode(".//xades:SigPolicyHash/ds:DigestValue", ns).InnerText)
        Assert.Equal("text/xml", propiedades.SelectSingleNode(".//xades:DataObjectFormat/xades:MimeType", ns).InnerText)
        Assert.NotNull(propiedades.SelectSingleNode(".//xades:SigningCertificate/xades:Cert/xades:IssuerSerial", ns))

        ' Changing a total after signing changes the digest of the URI="" reference, so the same
        ' certificate must now fail the check.
        doc.SelectSingleNode("//InvoiceTotal").InnerText = "214.95"
        Assert.False(FirmaValida(doc, New X509Certificate2(Pfx("prueba.pfx"), "1234")))
    End Sub

    <Fact>
    Public Sub LosTotalesDelFacturaeSonLosDeLaFactura()
        Informes.Preparar()
        ' With no certificate, only the XML is written and the single message is the warning. No
        ' xsig file may appear.
        EmitirFacturas(Nothing, Nothing, 0, 1)
        Assert.StartsWith("¡Atención! No hay Certificado seleccionado", Ui.Mensajes.Single())
        Assert.False(IO.File.Exists(Archivo("FX0001_f.xsig")))
        Dim doc As New XmlDocument
        doc.Load(Archivo("FX0001.xml"))
        Dim v = Function(ruta As String) doc.SelectSingleNode(ruta).InnerText
        Assert.Equal("72777888R000001", v("//BatchIdentifier"))
        ' Each file is its own batch holding one invoice, so the batch total equals this invoice's
        ' total: 95.00 + 19.95 = 114.95, while FX0002 totals 30.25.
        Assert.Equal("114.95", v("//Batch/TotalInvoicesAmount/TotalAmount"))
        Assert.Equal("95.00", v("//InvoiceTotals/TotalGrossAmountBeforeTaxes"))
        Assert.Equal("19.95", v("//InvoiceTotals/TotalTaxOutputs"))
        Assert.Equal("114.95", v("//InvoiceTotals/InvoiceTotal"))
        ' The tax block repeats the same base and amount. 19.95 is 21% of 95.00.
        Assert.Equal("95.00", v("//Invoice/TaxesOutputs/Tax/TaxableBase/TotalAmount"))
        Assert.Equal("19.95", v("//Invoice/TaxesOutputs/Tax/TaxAmount/TotalAmount"))
        ' Gross amounts are per line, and the document-level discount of 5.00 appears once under
        ' the line discounts.
        Assert.Equal({"50.00", "45.00"}, doc.SelectNodes("//InvoiceLine/GrossAmount").Cast(Of XmlNode)().Select(Function(x) x.InnerText).ToArray())
        Assert.Equal("5.00", v("//InvoiceLine/DiscountsAndRebates/Discount/DiscountAmount"))
        Assert.Equal("114.95", v("//PaymentDetails/Installment/InstallmentAmount"))
        ' El cliente 1 es persona juridica y el 2 fisica
        Assert.Equal("J", v("//BuyerParty/TaxIdentification/PersonTypeCode"))
        Assert.Equal("Construcciones Rioja SL", v("//BuyerParty/LegalEntity/CorporateName"))
        ' Loading into the same doc lets the v lambda, which captures doc, read the second file.
        doc.Load(Archivo("FX0002.xml"))
        Assert.Equal("F", v("//BuyerParty/TaxIdentification/PersonTypeCode"))
        Assert.Equal("Juan", v("//BuyerParty/Individual/Name"))
        Assert.Equal("30.25", v("//InvoiceTotals/InvoiceTotal"))
    End Sub

    ''' <summary>
    ''' Una factura que no se puede leer (su cliente no tiene BIC ni IBAN) se avisa y no deja un
    ''' XML hecho con los datos de la factura anterior.
    ''' </summary>
    <Fact>
    Public Sub UnaFacturaQueNoSePuedeLeerNoSeEscribe()
        Informes.Preparar()
        ' Removing both BIC and IBAN from client 2 makes its invoice unreadable for the export.
        Db.Exec("UPDATE Clientes SET BIC = NULL, IBAN = NULL WHERE Cl_Id = 2")
        EmitirFacturas(Nothing, Nothing, 0, 1)
        ' Two messages are expected, and the second file must not exist. This shows the failed
        ' invoice is skipped rather than written with the previous invoice's data.
        Assert.Equal(2, Ui.Mensajes.Count)
        Assert.True(IO.File.Exists(Archivo("FX0001.xml")))
        Assert.False(IO.File.Exists(Archivo("FX0002.xml")))
    End Sub

    <Fact>
    Public Sub UnaContraseñaMalaSeRechazaYNoQuedaCertificado()
        Informes.Preparar()
        ' With a wrong password, the first message is the error, CertificadoSys stays invalid, and
        ' the unsigned XML is still produced.
        EmitirFacturas("prueba.pfx", "mala", 0)
        Assert.StartsWith("Error : El Archivo de Certificado indicado o su Contraseña no son validos.", Ui.Mensajes(0))
        Assert.False(CertificadoSys.valido)
        Assert.True(IO.File.Exists(Archivo("FX0001.xml")))
        Assert.False(IO.File.Exists(Archivo("FX0001_f.xsig")))
    End Sub

    <Fact>
    Public Sub LoadCertificateSoloAceptaUnAlmacenConUnCertificadoDeFirma()
        ' Both values are filled in through the ByRef parameters of LoadCertificate. They start as
        ' Nothing, so each later assertion shows what that call itself left in them.
        Dim clave As java.security.PrivateKey = Nothing
        Dim proveedor As java.security.Provider = Nothing
        ' prueba.pfx lleva ademas un certificado sin clave, que no cuenta
        Assert.NotNull(modFraJavaFacturae.LoadCertificate(Pfx("prueba.pfx"), "1234", clave, proveedor))
        Assert.NotNull(clave)
        Assert.NotNull(proveedor)
        ' After a successful call has set both outputs, a store with no signing key returns
        ' Nothing and resets both to Nothing.
        Assert.Null(modFraJavaFacturae.LoadCertificate(Pfx("sinclave.pfx"), "1234", clave, proveedor))
        Assert.Null(clave)
        Assert.Null(proveedor)
        ' A missing file returns Nothing instead of throwing.
        Assert.Null(modFraJavaFacturae.LoadCertificate(Pfx("no-existe.pfx"), "1234", clave, proveedor))
    End Sub

    <Fact>
    Public Sub ElAlmacenDelUsuarioOfreceSusCertificadosConYSinElFiltroFnmt()
        Informes.Preparar()
        Dim cert As New X509Certificate2(Pfx("sinclave.pfx"), "1234")
        ' The certificate is added to the current user's personal store, and the Finally block
        ' removes it so the machine is left as it was.
        Dim almacen As New X509Store("MY", StoreLocation.CurrentUser)
        almacen.Open(OpenFlags.ReadWrite)
        almacen.Add(cert)
        Try
            Dim ofrecidos As New List(Of String)
            Dim f = Informes.Abrir(Function(m) m.mnuInfEmiFras, Function() Global.MDIFra.My.MyProject.Forms.frmFraEmiFras)
            ' The handlers nest because the selector only opens from inside the certificate
            ' dialog. Each one is registered before the btnCertificados click that opens its
            ' selector.
            Ui.AlAbrir(Of frmFraSelCerificado)(Sub(d)
                                                   Ui.AlAbrir(Of SelectorCertificados)(Sub(s)
                                                                                           ofrecidos.Add(String.Join(",", s.lstCertificados.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text)))
                                                                                           s.btnCancelar.PerformClick()
                                                                                       End Sub)
                                                   d.btnCertificados.PerformClick()
                                                   ' The first listing runs with the FNMT filter on and
                                                   ' is cancelled. The second runs with the filter off,
                                                   ' selects the added certificate and accepts it.
                                                   d.chkBuscarCertFNMT.Checked = False
                                                   Ui.AlAbrir(Of SelectorCertificados)(Sub(s)
                                                                                           ofrecidos.Add(String.Join(",", s.lstCertificados.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text)))
                                                                                           s.lstCertificados.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "EMPRESA EJEMPLO PRUEBAS").Selected = True
                                                                                           s.btnAceptar.PerformClick()
                                                                                       End Sub)
                                                   d.btnCertificados.PerformClick()
                                                   d.btnAceptar.PerformClick()
                                               End Sub)
            Ui.Run(Sub() f.mnuImpSelCertificado.PerformClick())
            ' The filtered list must hide the test certificate and the unfiltered list must show
            ' it.
            Assert.DoesNotContain("EMPRESA EJEMPLO PRUEBAS", ofrecidos(0))
            Assert.Contains("EMPRESA EJEMPLO PRUEBAS", ofrecidos(1))
            ' Accepting a store certificate makes it the current CertificadoSys with Tipo
            ' "certificado" and marks it valid.
            Assert.Equal(cert.Thumbprint, CType(CertificadoSys.CertificadoSys, X509Certificate2).Thumbprint)
            Assert.Equal("certificado", CertificadoSys.Tipo)
            Assert.True(CertificadoSys.valido)
        Finally
            almacen.Remove(cert)
            almacen.Close()
        End Try
    End Sub
End Class

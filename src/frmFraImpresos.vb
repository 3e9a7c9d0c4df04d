Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

''' <summary>
''' Impresos: listados, documentos e impresos en blanco. Quien llama pone PrintDoc (y QryDs, Numero
''' o Impresora, segun el documento) y llama a Show; el trabajo se hace dentro de Show y la ventana
''' se oculta sin cerrarse, asi los cuatro valores siguen en la instancia para la llamada siguiente.
''' Cada documento lee solo los suyos: QryDs los que vienen de una rejilla, Numero "Factura"
''' (Facturas.Numero) y "BancoRemesa"/"BancoRemesaCta" (Remesas.Rem_Id), Impresora solo "EmiFacturas".
''' </summary>
Public Class frmFraImpresos

#Region "Declaraciones"
    ''' <summary>
    ''' Chooses the branch in Imprimir and also becomes the job name and the preview title; a value
    ''' that matches no Case adds no renglones, so the user only sees the "No hay datos que
    ''' imprimir" message.
    ''' </summary>
    Public PrintDoc As String
    ''' <summary>
    ''' SQL text that Tabla runs as given for the grid-based documents; each branch then reads
    ''' columns by name, so the query must return those columns (for example Numero, Fecha, Cuenta
    ''' and Importe for the two List cases).
    ''' </summary>
    Public QryDs As String
    Public Numero As Long
    ''' <summary>"Pantalla" o vacio: vista previa; "PDFCreator": archivo PDF; otro valor: impresora.</summary>
    Public Impresora As String

    ''' <summary>
    ''' Un renglon de la pagina. Cols son pares x, ancho en centesimas de pulgada desde el margen
    ''' (ancho negativo: alineado a la derecha); cada texto puede tener varias lineas (vbLf). En una
    ''' Caja cada par es un recuadro de alto Alto, con la etiqueta (primera linea) en pequeño.
    ''' </summary>
    Private Class Renglon
        ''' <summary>
        ''' One text per column pair, in order; Dibujar leaves any pair without a text blank and
        ''' ignores extra texts.
        ''' </summary>
        Public Textos() As String
        ''' <summary>
        ''' Pair i holds x at Cols(i) and width at Cols(i+1); CLIN, for example, places Concepto at
        ''' x 75 with width 275, and Unidades at x 350 with width 80, right-aligned.
        ''' </summary>
        Public Cols() As Integer
        Public Fuente As Font
        ''' <summary>
        ''' Read only when Caja is set; it is in hundredths of an inch and AltoRenglon scales it by
        ''' K.
        ''' </summary>
        Public Alto As Single
        ''' <summary>
        ''' A Caja is drawn as a rectangle for every pair, with the first line of its text as a
        ''' small label and the other lines below it in Fuente.
        ''' </summary>
        Public Caja As Boolean
        ''' <summary>
        ''' The single text wraps across the full ANCHO, and its height is measured rather than
        ''' counted in lines.
        ''' </summary>
        Public Parrafo As Boolean
        ''' <summary>
        ''' Fila copies this from mSalto and then clears mSalto, so only the first renglon added
        ''' after mSalto is set carries it.
        ''' </summary>
        Public Salto As Boolean             'Empieza en pagina nueva
        ''' <summary>
        ''' PrintPage adds the heights of this renglon and the Junto-1 renglones after it and moves
        ''' the whole group to a new page when it does not fit; 0 or 1 keeps only this renglon.
        ''' </summary>
        Public Junto As Integer             'Renglones que van en la misma pagina que este
        ''' <summary>
        ''' Holds the list that mCab pointed to when the renglon was created, so every renglon made
        ''' under one header shares the same list object.
        ''' </summary>
        Public Cab As List(Of Renglon)      'Se repiten al principio de la pagina siguiente
    End Class

    'La barra de la vista previa de Mono (ver tbVista_ButtonClick)
    Private WithEvents tbVista As ToolBar
    ''' <summary>
    ''' The whole document is built here before any output starts; PrintPage walks through it with
    ''' mPos, and Imprimir clears it at the start of each Show.
    ''' </summary>
    Dim mRenglones As New List(Of Renglon)
    ''' <summary>
    ''' Fila stamps this into each new renglon; Nothing means pages that begin on those renglones
    ''' get no repeated header.
    ''' </summary>
    Dim mCab As List(Of Renglon)
    ''' <summary>
    ''' Set by Titulo and copied by Columnas, which therefore needs Titulo to have run earlier for
    ''' the same document.
    ''' </summary>
    Dim mTitulos As List(Of Renglon)
    ''' <summary>
    ''' A one-shot request for a page break before the next renglon; Factura and Albaran set it so
    ''' each one in a batch starts on its own page.
    ''' </summary>
    Dim mSalto As Boolean
    ''' <summary>
    ''' Index of the next renglon to draw; it survives from one PrintPage call to the next and is
    ''' reset only in BeginPrint.
    ''' </summary>
    Dim mPos As Integer
    Dim mPagina As Integer

    ''' <summary>
    ''' Shared base fonts; Letra returns scaled copies of them for drawing on the printer, and
    ''' AltoRenglon measures line heights with the base fonts.
    ''' </summary>
    Dim fNormal As New Font("Arial", 8)
    Dim fNegrita As New Font("Arial", 8, FontStyle.Bold)
    Dim fGrande As New Font("Arial", 10, FontStyle.Bold)
    Dim fTitulo As New Font("Arial", 14, FontStyle.Bold)
    Dim fPequeña As New Font("Arial", 6)

    'Ancho util de un A4 con margenes de media pulgada
    Const ANCHO As Integer = 727
    'Las columnas van en centesimas de pulgada; K las pasa a las unidades de la pagina
    Dim K As Single = 1
    'El texto se dibuja a escala de su tamaño (ver PrintDocument1_PrintPage)
    Dim mEscala As Single = 1
    ''' <summary>
    ''' Number format with a thousands separator and two decimals, using the separators of the
    ''' current culture.
    ''' </summary>
    Const IMP As String = "#,##0.00"
    'Columnas de las lineas de factura y albaran, y de los totales
    ReadOnly CLIN() As Integer = {0, 75, 75, 275, 350, -80, 430, -75, 505, -45, 550, -105, 655, -72}
    ''' <summary>
    ''' The unvalued line layout: Código 0-75, a wide Concepto 75-580, and Unidades right-aligned
    ''' from 580 to 727.
    ''' </summary>
    ReadOnly CLINA() As Integer = {0, 75, 75, 505, 580, -147}
    ''' <summary>
    ''' Five right-aligned columns for the Iva breakdown (base, % Iva, cuota, % rec, cuota),
    ''' spanning 0 to 430.
    ''' </summary>
    ReadOnly CIVA() As Integer = {0, -110, 110, -60, 170, -100, 270, -60, 330, -100}
    ''' <summary>
    ''' A label at 400 with width 200 and an amount right-aligned from 600 to 727, so totals sit at
    ''' the right edge.
    ''' </summary>
    ReadOnly CTOT() As Integer = {400, 200, 600, -127}
    ''' <summary>
    ''' Two halves of width 360 separated by a 7-unit gap: 0-360 and 367-727.
    ''' </summary>
    ReadOnly CDOS() As Integer = {0, 360, 367, 360}
#End Region

#Region "Formulario"
    ''' <summary>
    ''' Cada Show hace el trabajo de PrintDoc y vuelve a ocultar la ventana, que no se cierra: los
    ''' miembros siguen para la llamada siguiente y el proximo Show vuelve a pasar por aqui.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        ' Calls the base first so the window actually appears before the work begins.
        MyBase.SetVisibleCore(value)
        ' Me.Hide below comes back through this method with False, and leaving here keeps it from
        ' printing again.
        If Not value Then Exit Sub
        lblMensaje.Text = "Imprimiendo : " & PrintDoc
        ' Imprimir blocks the UI thread, so the label is painted now or it would not be seen while
        ' the work runs.
        Me.Refresh()
        ' Any exception from the queries, the composition or the output is shown in a message box,
        ' and the window is still hidden afterwards.
        Try
            Imprimir()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Me.Hide()
    End Sub
#End Region

#Region "Documentos"
    ''' <summary>Carga los datos de PrintDoc, compone sus renglones y los manda a su salida.</summary>
    Private Sub Imprimir()
        ' destino stays "Pantalla" unless an EmiFacturas branch changes it; archivo is only used
        ' when the output is a PDF.
        Dim tbl As DataTable
        Dim myRow As DataRow
        Dim destino As String = "Pantalla"
        Dim archivo As String = ""
        Dim orden As String
        Dim c() As Integer
        '------------------------------------------------------------------
        mRenglones.Clear()
        mCab = Nothing
        mSalto = False
        ' Becomes the name of the print job.
        PrintDocument1.DocumentName = PrintDoc
        '------------------------------------------------------------------
        Select Case PrintDoc
            Case "Clientes", "Clientes Alf"
                ' The plain name sorts by code and the "Alf" variant by name (Cuenta); the same
                ' choice picks the wording of the title.
                orden = If(PrintDoc = "Clientes", "Codigo", "Cuenta")
                tbl = Tabla("SELECT Codigo, Cuenta, Direccion, CodPostal, Poblacion, NIF FROM Clientes ORDER BY " & orden)
                ' Six pairs that fill the width: 0-60, 60-280, 280-485, 485-530, 530-645 and
                ' 645-727.
                c = {0, 60, 60, 220, 280, 205, 485, 45, 530, 115, 645, 82}
                Titulo("Listado de Clientes por " & If(PrintDoc = "Clientes", "Código", "Nombre"))
                Columnas(c, "Código", "Nombre", "Dirección", "C.P.", "Población", "NIF")
                For Each myRow In tbl.Rows
                    Fila(c, fNormal, Txt(myRow("Codigo")), Txt(myRow("Cuenta")), Txt(myRow("Direccion")), Txt(myRow("CodPostal")), Txt(myRow("Poblacion")), Txt(myRow("NIF")))
                Next
                ' Clients have no amount, so the total line shows only the count.
                Total("Clientes : " & tbl.Rows.Count, "")

            Case "Clientes Agenda", "Clientes Agenda Alf"
                orden = If(PrintDoc = "Clientes Agenda", "Codigo", "Cuenta")
                ' Uses SELECT * because the agenda reads contact fields (Telefono1, Telefono2,
                ' Email, WWW, Provincia) besides the address.
                tbl = Tabla("SELECT * FROM Clientes ORDER BY " & orden)
                c = {0, 60, 60, 310, 370, 135, 505, 222}
                Titulo("Agenda de Clientes por " & If(PrintDoc = "Clientes Agenda", "Código", "Nombre"))
                Columnas(c, "Código", "Nombre y Dirección", "Teléfono / Fax", "Email / Web")
                For Each myRow In tbl.Rows
                    ' The texts contain vbLf, so AltoRenglon makes the row as tall as its longest
                    ' cell; the name cell has three lines, giving 3 line heights plus 1.
                    Fila(c, fNormal, Txt(myRow("Codigo")),
                         Txt(myRow("Cuenta")) & vbLf & Txt(myRow("Direccion")) & vbLf & Txt(myRow("CodPostal")) & " " & Txt(myRow("Poblacion")) & " (" & Txt(myRow("Provincia")) & ")",
                         "Tel: " & Txt(myRow("Telefono1")) & vbLf & "Fax: " & Txt(myRow("Telefono2")),
                         Txt(myRow("Email")) & vbLf & Txt(myRow("WWW")) & vbLf & " ")
                Next

            Case "Productos", "Productos Alf"
                orden = If(PrintDoc = "Productos", "Productos.Codigo", "Productos.Nombre")
                ' The LEFT JOINs keep products that have no family or no Iva type, and their cells
                ' come out empty through Txt.
                tbl = Tabla("SELECT Productos.Codigo, Productos.Nombre, Familias.Nombre AS Familia, Productos.Precio, Productos.Dto, Iva.Iva FROM (Productos LEFT JOIN Familias ON Productos.Fam_Id = Familias.Fam_Id) LEFT JOIN Iva ON Productos.Iva_Id = Iva.Iva_Id ORDER BY " & orden)
                c = {0, 85, 85, 290, 375, 145, 520, -85, 605, -50, 655, -72}
                Titulo("Listado de Productos por " & If(PrintDoc = "Productos", "Código", "Nombre"))
                Columnas(c, "Código", "Nombre", "Familia", "Precio", "% Dto", "% Iva")
                For Each myRow In tbl.Rows
                    ' "0.##" drops trailing zeros, so a rate of 21 shows as "21".
                    Fila(c, fNormal, Txt(myRow("Codigo")), Txt(myRow("Nombre")), Txt(myRow("Familia")), Txt(myRow("Precio"), IMP), Txt(myRow("Dto")), Txt(myRow("Iva"), "0.##"))
                Next

            Case "FP"
                tbl = Tabla("SELECT * FROM FP ORDER BY Nombre")
                c = {0, 250, 250, -60, 310, -130, 440, -130, 570, -80}
                Titulo("Listado de Formas de Pago")
                Columnas(c, "Forma de Pago", "Plazos", "Días 1er Plazo", "Días entre Plazos", "Intervalo")
                For Each myRow In tbl.Rows
                    Fila(c, fNormal, Txt(myRow("Nombre")), Txt(myRow("Plazos")), Txt(myRow("PDias")), Txt(myRow("MDias")), Txt(myRow("DM")))
                Next

            Case "Iva"
                tbl = Tabla("SELECT * FROM Iva ORDER BY Iva")
                c = {0, 300, 300, -80, 380, -80}
                Titulo("Listado de Tipos de Iva")
                Columnas(c, "Tipo de Iva", "% Iva", "% Rec")
                For Each myRow In tbl.Rows
                    Fila(c, fNormal, Txt(myRow("Nombre")), Txt(myRow("Iva"), "0.00"), Txt(myRow("Rec"), "0.00"))
                Next

            Case "Familias"
                tbl = Tabla("SELECT * FROM Familias ORDER BY Nombre")
                c = {0, 300, 300, 150}
                Titulo("Listado de Familias")
                Columnas(c, "Familia", "Nemo")
                For Each myRow In tbl.Rows
                    Fila(c, fNormal, Txt(myRow("Nombre")), Txt(myRow("Nemo")))
                Next

            Case "ListAlbaranes", "ListFacturas"
                ' The query comes from the grid, so the list follows whatever filter and order the
                ' grid has; albaranes also need a FraNum column.
                tbl = Tabla(QryDs)
                c = {0, -60, 70, 80, 150, 360, 510, -80, 600, -127}
                Titulo("Listado de " & If(PrintDoc = "ListAlbaranes", "Albaranes", "Facturas"))
                Columnas(c, "Número", "Fecha", "Cliente", If(PrintDoc = "ListAlbaranes", "Factura", ""), "Importe")
                For Each myRow In tbl.Rows
                    Fila(c, fNormal, Txt(myRow("Numero"), "0000"), Txt(myRow("Fecha"), "dd/MM/yyyy"), Txt(myRow("Cuenta")),
                         If(PrintDoc = "ListAlbaranes" AndAlso ValCDbl(myRow("FraNum")) <> 0, Txt(myRow("FraNum"), "0000"), ""), Txt(myRow("Importe"), IMP))
                Next
                ' Suma adds up the Importe column of the same table that was listed.
                Total(If(PrintDoc = "ListAlbaranes", "Albaranes : ", "Facturas : ") & tbl.Rows.Count, Suma(tbl))

            Case "ListRecibos"
                tbl = Tabla(QryDs)
                c = {0, 90, 90, 40, 130, 215, 350, 80, 430, 85, 515, 100, 615, -112}
                Titulo("Listado de Recibos")
                Columnas(c, "Número", "Plazo", "Cliente", "Fecha", "Vencimiento", "Estado", "Importe")
                For Each myRow In tbl.Rows
                    Fila(c, fNormal, Txt(myRow("Numero")), Txt(myRow("NPlazo")) & "/" & Txt(myRow("TPlazo")), Txt(myRow("CliNombre")), Txt(myRow("Fecha"), "dd/MM/yyyy"),
                         Txt(myRow("Vto"), "dd/MM/yyyy"), Txt(myRow("ERNombre")), Txt(myRow("Importe"), IMP))
                Next
                Total("Recibos : " & tbl.Rows.Count, Suma(tbl))

            ' Titulo is set here, and Remesa adds the columns and the rows; the "Cta" variant adds
            ' each client's bank account.
            Case "Remesa", "RemesaCta"
                tbl = Tabla(QryDs)
                Titulo("Remesa de Recibos")
                Remesa(tbl, PrintDoc = "RemesaCta")

            Case "BancoRemesa", "BancoRemesaCta"
                ' Numero holds the Rem_Id here; when no remittance matches, nothing is added and
                ' the no-data message appears.
                tbl = Tabla("SELECT Remesas.*, CtaBanco.Banco, CtaBanco.BIC, CtaBanco.IBAN FROM Remesas LEFT JOIN CtaBanco ON Remesas.CtaBanco_Id = CtaBanco.CtaBanco_Id WHERE Remesas.Rem_Id = @p0", Numero)
                If tbl.Rows.Count > 0 Then
                    myRow = tbl.Rows(0)
                    Titulo("Remesa de Recibos Nº " & Txt(myRow("Numero")))
                    Fila(CDOS, fNormal, "Fecha de Creación : " & Txt(myRow("FechaCreacion"), "dd/MM/yyyy"), "Fecha de Cargo : " & Txt(myRow("FechaVto"), "dd/MM/yyyy"))
                    Fila(CDOS, fNormal, "Cuenta de Abono : " & Txt(myRow("Banco")) & "   BIC " & Txt(myRow("BIC")), "IBAN " & Txt(myRow("IBAN")))
                    Fila(CDOS, fNormal, "Servicio : " & Txt(myRow("Servicio")) & "   Recibos : " & Txt(myRow("NumRec")), "Importe : " & Txt(myRow("Importe"), IMP))
                    ' An empty text still has the height of one fNormal line, which leaves a gap
                    ' before the column header.
                    Fila({0, ANCHO}, fNormal, "")
                    ' Reuses tbl for the receipts of the same remittance; the MandatoRef column
                    ' included here is what makes Remesa add the mandate line, and the INNER JOIN
                    ' leaves out receipts whose client is not found.
                    tbl = Tabla("SELECT Recibos.Numero, Recibos.NPlazo, Recibos.TPlazo, Recibos.Vto, Recibos.Importe, Clientes.Cuenta AS CliNombre, Clientes.NIF, Clientes.Banco, Clientes.BIC, Clientes.IBAN, Clientes.MandatoRef, Clientes.MandatoFecha FROM Recibos INNER JOIN Clientes ON Recibos.Cl_Id = Clientes.Cl_Id WHERE Recibos.Rem_Id = @p0 ORDER BY Recibos.Vto", Numero)
                    Remesa(tbl, PrintDoc = "BancoRemesaCta")
                End If

            Case "Recibos"
                tbl = Tabla(QryDs)
                ' Receipts follow one another with no forced page break; Recibo's Junto keeps each
                ' one whole.
                For Each myRow In tbl.Rows
                    Recibo(myRow)
                    ' The flag is set while the document is being composed, before Salida runs,
                    ' and needs a Rec_Id column in QryDs.
                    Exec("UPDATE Recibos SET Impr = True WHERE Rec_Id = @p0", myRow("Rec_Id"))
                Next

            Case "EmiAlbaranes"
                tbl = Tabla(QryDs)
                For Each myRow In tbl.Rows
                    ' Each Albaran sets mSalto, so every albaran after the first starts on a new
                    ' page.
                    Albaran(myRow("Alb_Id"))
                Next

            Case "Factura"
                Factura(Numero)

            Case "EmiFacturas", "EmiFacturasImpresora", "EmiFacturasPDFTodas", "EmiFacturasPDFIndividual"
                tbl = Tabla(QryDs)
                For Each myRow In tbl.Rows
                    ' In the individual PDF mode each invoice is composed and printed on its own,
                    ' so the list is cleared before each one.
                    If PrintDoc = "EmiFacturasPDFIndividual" Then
                        ' Un archivo por factura, con el nombre de su Facturae: FX0001.pdf
                        mRenglones.Clear()
                        Factura(myRow("Numero"))
                        ' Format pads the invoice number to four digits, so number 7 gives the
                        ' file name FX0007.
                        Salida("PDFCreator", "FX" & Format(myRow("Numero"), "0000"))
                    Else
                        Factura(myRow("Numero"))
                    End If
                Next
                ' Each invoice is already printed, and leaving here keeps the shared Salida below
                ' from printing the last one again; with no rows the code falls through to the
                ' no-data message.
                If PrintDoc = "EmiFacturasPDFIndividual" AndAlso tbl.Rows.Count > 0 Then Exit Sub
                ' Las facturas en un solo archivo: FX0001-0007.pdf, de la primera a la ultima
                If tbl.Rows.Count > 0 Then archivo = "FX" & Format(tbl.Rows(0)("Numero"), "0000") & If(tbl.Rows.Count > 1, "-" & Format(tbl.Rows(tbl.Rows.Count - 1)("Numero"), "0000"), "")
                If PrintDoc = "EmiFacturasImpresora" Then destino = "Impresora"
                If PrintDoc = "EmiFacturasPDFTodas" Then destino = "PDFCreator"
                ' An empty Impresora keeps the preview; "Pantalla" and "PDFCreator" pass through
                ' unchanged; any other value becomes "Impresora", which Salida handles in Case
                ' Else.
                If PrintDoc = "EmiFacturas" AndAlso Impresora <> "" Then destino = If(Impresora = "Pantalla" Or Impresora = "PDFCreator", Impresora, "Impresora")

            Case "Resguardo de Deposito"
                ' Blank forms pass Nothing as the client, so the client box shows only its label,
                ' and the field labels in datos appear with nothing after them.
                Cabecera("Resguardo de Depósito", "Número :" & vbLf & "Fecha :", Nothing)
                ' Box heights are in hundredths of an inch, so this box is 3 inches tall.
                Caja({0, ANCHO}, 300, fNormal, "Descripción de lo depositado")
                Caja({0, ANCHO}, 120, fNormal, "Observaciones")
                Caja(CDOS, 90, fNormal, "Firma del Cliente", "Por la Empresa")

            Case "Orden de Reparacion"
                Cabecera("Orden de Reparación", "Número :" & vbLf & "Fecha :" & vbLf & "Fecha de Entrega :", Nothing)
                Caja({0, ANCHO}, 60, fNormal, "Aparato / Objeto")
                Caja({0, ANCHO}, 200, fNormal, "Avería o Trabajo Solicitado")
                Caja({0, ANCHO}, 200, fNormal, "Trabajo Realizado")
                Caja({0, ANCHO}, 80, fNormal, "Observaciones")
                Caja(CDOS, 90, fNormal, "Conforme el Cliente (Firma)", "Por la Empresa")

            Case "Presupuesto Blanco"
                EnBlanco("Presupuesto", "Validez del Presupuesto / Observaciones", "Aceptado (Firma y Fecha)")
            Case "Albaran Blanco"
                EnBlanco("Albarán", "Observaciones", "Recibí (Firma y Fecha)")
            Case "Factura Blanca"
                EnBlanco("Factura", "Forma de Pago", "Vencimientos")

            Case "Mandato SEPA CORE", "Mandato SEPA B2B"
                Mandato(PrintDoc = "Mandato SEPA B2B")
        End Select
        '------------------------------------------------------------------
        If mRenglones.Count = 0 Then
            ' Reached when PrintDoc matches no Case, when the query returned no rows, or when the
            ' record that was asked for does not exist.
            MsgBox("No hay datos que imprimir")
            Exit Sub
        End If
        Salida(destino, archivo)
    End Sub

    ''' <summary>Empresa y documento arriba, el cliente (o su recuadro en blanco) debajo.</summary>
    Private Sub Cabecera(ByVal titulo As String, ByVal datos As String, ByVal cli As DataRow)
        ' Stays empty without a client, leaving just the "Cliente" label in the box.
        Dim strCli As String = ""
        ' The heading rows carry no repeated header, so a page break inside them does not repeat
        ' an older one.
        mCab = Nothing
        ' The company name goes on the left in the title font, and the document name in upper case
        ' is right-aligned in 420-727.
        Fila({0, 420, 420, -307}, fTitulo, regEmp.Cuenta, titulo.ToUpper)
        Fila({0, 480}, fNormal, regEmp.Direccion & vbLf & regEmp.CodPostal & " " & regEmp.Poblacion & " (" & regEmp.Provincia & ")" & vbLf & "NIF : " & regEmp.NIF & vbLf & "Teléfono : " & regEmp.Telefono1 & "   Fax : " & regEmp.Telefono2 & vbLf & regEmp.Email & "   " & regEmp.WWW)
        Fila({0, ANCHO}, fNormal, "")
        If cli IsNot Nothing Then
            strCli = Txt(cli("Cuenta")) & vbLf & Txt(cli("Direccion")) & vbLf & Txt(cli("CodPostal")) & " " & Txt(cli("Poblacion")) & vbLf & Txt(cli("Provincia")) & vbLf & "NIF : " & Txt(cli("NIF"))
        End If
        ' Two boxes 85 high, the client in 0-420 and the document data in 430-727; the first line
        ' of each text is drawn as the small label.
        Caja({0, 420, 430, 297}, 85, fNormal, "Cliente" & vbLf & strCli, titulo & vbLf & datos)
        Fila({0, ANCHO}, fNormal, "")
    End Sub

    ''' <summary>
    ''' Lineas del documento (las de texto, familia TEXT, solo con su concepto) y, valorado, el
    ''' desglose del Iva por tipo: base, cuota y recargo (este solo en Recargo de Equivalencia).
    ''' </summary>
    Private Sub Lineas(ByVal det As DataTable, ByVal valorado As Boolean, ByVal RIva_Id As Long, ByVal doc As String)
        Dim myRow As DataRow
        ' Keyed by Iva_Id, so the breakdown comes out in Iva_Id order; each array holds base, %
        ' Iva, cuota, % rec and recargo cuota.
        Dim ivas As New SortedDictionary(Of Long, Double())
        Dim uImporte, uBase As Double
        Dim t() As Double
        Dim cab As Renglon
        '------------------------------------------------------------------
        mCab = Nothing
        If valorado Then
            ' Created with Fila so it prints once here on the first page, and the same object goes
            ' into mCab below so it repeats on later pages.
            cab = Fila(CLIN, fNegrita, "Código", "Concepto", "Unidades", "Precio", "% Dto", "Importe", "% Iva")
        Else
            cab = Fila(CLINA, fNegrita, "Código", "Concepto", "Unidades")
        End If
        ' The "(continuación)" row is made with Nueva, so it is never printed in the flow and
        ' appears only at the top of continuation pages, followed by the column header.
        mCab = New List(Of Renglon) From {Nueva({0, ANCHO}, fNegrita, doc & " (continuación)"), cab}
        '------------------------------------------------------------------
        For Each myRow In det.Rows
            ' Lines of the TEXT family print only their concept; the Iva tally below still runs
            ' for them whenever they have an amount and an Iva_Id.
            If Txt(myRow("Nombre")) = "TEXT" Then
                Fila(CLIN, fNormal, "", Txt(myRow("Concepto")))
            ElseIf valorado Then
                Fila(CLIN, fNormal, Txt(myRow("Codigo")), Txt(myRow("Concepto")), Txt(myRow("Unidades"), IMP), Txt(myRow("Precio"), IMP), Txt(myRow("Dto")), Txt(myRow("Importe"), IMP), Txt(myRow("Iva"), "0.##"))
            Else
                Fila(CLINA, fNormal, Txt(myRow("Codigo")), Txt(myRow("Concepto")), Txt(myRow("Unidades"), IMP))
            End If
            uImporte = ValCDbl(myRow("Importe"))
            ' Lines with a zero amount or without an Iva type are left out of the breakdown.
            If uImporte <> 0 And ValCDbl(myRow("Iva_Id")) > 0 Then
                ' The first line of each type fixes the rates that every later line of that type
                ' uses.
                If Not ivas.ContainsKey(myRow("Iva_Id")) Then ivas(myRow("Iva_Id")) = {0, ValCDbl(myRow("Iva")), 0, ValCDbl(myRow("Rec")), 0}
                t = ivas(myRow("Iva_Id"))
                uBase = FormatNum(uImporte, 2, True)
                t(0) += uBase
                ' The cuota is worked out line by line and then added: lines of 10.00 and 20.00 at
                ' 21 % give 2.10 + 4.20 = 6.30.
                t(2) += FormatNum(uBase * t(1) / 100, 2, True)
                ' Recargo is only added up when the document's RIva_Id equals regRIvaREquiv; this
                ' running sum passes through FormatNum after every addition.
                If RIva_Id = regRIvaREquiv Then t(4) = FormatNum(t(4) + uBase * t(3) / 100, 2, True)
            End If
        Next
        ' Cleared so that the rows after the lines carry no continuation header.
        mCab = Nothing
        ' A box 1 unit high is drawn as a thin horizontal rule under the last line.
        Caja({0, ANCHO}, 1, fNormal, "")
        ' An unvalued albaran has no Iva breakdown, so it ends after the lines.
        If Not valorado Then Exit Sub
        '------------------------------------------------------------------
        Fila({0, ANCHO}, fNormal, "")
        Fila(CIVA, fNegrita, "Base Imp", "% Iva", "Cuota", If(RIva_Id = regRIvaREquiv, "% Rec", ""), If(RIva_Id = regRIvaREquiv, "Cuota", ""))
        For Each t In ivas.Values
            ' A type whose bases cancel to zero, such as a charge and a refund of the same amount,
            ' does not get a row.
            If t(0) <> 0 Then
                Fila(CIVA, fNormal, Format(t(0), IMP), Format(t(1), "0.00"), Format(t(2), IMP), If(RIva_Id = regRIvaREquiv, Format(t(3), "0.00"), ""), If(RIva_Id = regRIvaREquiv, Format(t(4), IMP), ""))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the lines of one document for Lineas; campo is the key column (Fra_Id or Alb_Id),
    ''' doc is "F" or "A", and lines marked 'T' are included for both kinds of document. The INNER
    ''' JOINs leave out any line whose product, family or Iva type is not found, and the sort uses
    ''' the line order kept for that kind of document.
    ''' </summary>
    Private Function Detalles(ByVal campo As String, ByVal id As Object, ByVal doc As String) As DataTable
        Dim StrQuery As String
        StrQuery = "SELECT Familias.Nombre, Productos.Codigo, Detalles.Concepto, Detalles.Unidades, Detalles.Precio, Detalles.Dto, Detalles.Importe, Detalles.Iva_Id, Iva.Iva, Iva.Rec"
        StrQuery += " FROM Iva INNER JOIN (Detalles INNER JOIN (Productos INNER JOIN Familias ON Productos.Fam_Id = Familias.Fam_Id)"
        StrQuery += " ON Detalles.Prod_Id = Productos.Prod_Id) ON Iva.Iva_Id = Detalles.Iva_Id"
        StrQuery += " WHERE Detalles." & campo & " = @p0 AND (Detalles.Doc = @p1 OR Detalles.Doc = 'T')"
        StrQuery += " ORDER BY Detalles." & If(doc = "F", "LineaFra", "LineaAlb")
        Return Tabla(StrQuery, id, doc)
    End Function

    ''' <summary>Una factura por su numero, en pagina nueva; queda marcada como impresa (Impr).</summary>
    Private Sub Factura(ByVal numFactura As Long)
        Dim fra, cli, fp, vto As DataTable
        Dim f, myRow As DataRow
        Dim importe As Double
        '------------------------------------------------------------------
        fra = Tabla("SELECT * FROM Facturas WHERE Numero = @p0", numFactura)
        ' An invoice number that does not exist adds nothing.
        If fra.Rows.Count = 0 Then Exit Sub
        f = fra.Rows(0)
        ' cli.Rows(0) is used below with no check, so an invoice whose client is missing throws,
        ' and SetVisibleCore reports the error.
        cli = Tabla("SELECT * FROM Clientes WHERE Cl_Id = @p0", f("Cl_Id"))
        fp = Tabla("SELECT Nombre FROM FP WHERE FP_Id = @p0", f("FP_Id"))
        vto = Tabla("SELECT Vto, NPlazo, TPlazo, Importe FROM Recibos WHERE Fra_Id = @p0 ORDER BY Vto", f("Fra_Id"))
        '------------------------------------------------------------------
        mSalto = True
        Cabecera("Factura", "Número : " & Format(f("Numero"), "0000") & vbLf & "Fecha : " & Txt(f("Fecha"), "dd/MM/yyyy") & vbLf & "Cliente : " & Txt(cli.Rows(0)("Codigo")), cli.Rows(0))
        Lineas(Detalles("Fra_Id", f("Fra_Id"), "F"), True, ValCDbl(f("RIva_Id")), "Factura Nº " & Format(f("Numero"), "0000"))
        '------------------------------------------------------------------
        ' El total es el guardado en la factura (Facturas.Importe), el mismo de sus recibos
        importe = ValCDbl(f("Importe"))
        Fila({0, ANCHO}, fNormal, "")
        ' Junto 4 keeps Base, Cuota, Retención and Total together; the Retención row is always
        ' added (left blank when Ret is 0), so the group always has four rows.
        Fila(CTOT, fNormal, "Base Imponible", Txt(f("Base"), IMP)).Junto = 4
        Fila(CTOT, fNormal, "Cuota Iva", Txt(f("CuotaIVA"), IMP))
        Fila(CTOT, fNormal, If(ValCDbl(f("Ret")) <> 0, "Retención " & Format(ValCDbl(f("Ret")), "0.##") & " %", ""), If(ValCDbl(f("Ret")) <> 0, "-" & Txt(f("ImpRet"), IMP), ""))
        Fila(CTOT, fGrande, "Total Factura", Format(importe, IMP) & " €")
        ' The text comes from CNtoL, which is passed the total, the units "euros" and "céntimos",
        ' and the FormatNum value with 2 decimals.
        Parrafo("Son : " & CNtoL(FormatNum(importe, 2, True), 2, True, "euros", "céntimos"), fNormal)
        '------------------------------------------------------------------
        Fila({0, ANCHO}, fNormal, "")
        ' When the invoice has no payment method, the name in regFPdef is printed.
        Fila({0, ANCHO}, fNegrita, "Forma de Pago : " & If(fp.Rows.Count > 0, Txt(fp.Rows(0)("Nombre")), regFPdef.Nombre))
        ' The bank line is printed only when the client has an IBAN.
        If Txt(cli.Rows(0)("IBAN")) <> "" Then
            Fila({0, ANCHO}, fNormal, "Domiciliación : " & Txt(cli.Rows(0)("Banco")) & "   BIC " & Txt(cli.Rows(0)("BIC")) & "   IBAN " & Txt(cli.Rows(0)("IBAN")))
        End If
        If vto.Rows.Count > 0 Then
            ' A narrow three-column table: the due date at 0-100, the plazo right-aligned at
            ' 100-160 and the amount right-aligned at 160-270.
            Fila({0, 100, 100, -60, 160, -110}, fNegrita, "Vencimiento", "Plazo", "Importe")
            For Each myRow In vto.Rows
                Fila({0, 100, 100, -60, 160, -110}, fNormal, Txt(myRow("Vto"), "dd/MM/yyyy"), Txt(myRow("NPlazo")) & "/" & Txt(myRow("TPlazo")), Txt(myRow("Importe"), IMP))
            Next
        End If
        If Txt(f("ObservFraImpr")) <> "" Then Parrafo("Observaciones : " & Txt(f("ObservFraImpr")), fNormal)
        '------------------------------------------------------------------
        Exec("UPDATE Facturas SET Impr = True WHERE Fra_Id = @p0", f("Fra_Id"))
    End Sub

    ''' <summary>
    ''' Un albaran en pagina nueva, valorado si el cliente lo pide (ImpAlbValor); queda marcado
    ''' como impreso (Impr).
    ''' </summary>
    Private Sub Albaran(ByVal Alb_Id As Long)
        Dim alb, cli As DataTable
        Dim a As DataRow
        Dim valorado As Boolean
        '------------------------------------------------------------------
        alb = Tabla("SELECT * FROM Albaranes WHERE Alb_Id = @p0", Alb_Id)
        If alb.Rows.Count = 0 Then Exit Sub
        a = alb.Rows(0)
        cli = Tabla("SELECT * FROM Clientes WHERE Cl_Id = @p0", a("Cl_Id"))
        ' A nonzero ImpAlbValor on the client makes the albaran show prices, the Iva breakdown and
        ' the totals.
        valorado = ValCDbl(cli.Rows(0)("ImpAlbValor")) <> 0
        '------------------------------------------------------------------
        mSalto = True
        Cabecera("Albarán", "Número : " & Format(a("Numero"), "0000") & vbLf & "Fecha : " & Txt(a("Fecha"), "dd/MM/yyyy") & vbLf & "Cliente : " & Txt(cli.Rows(0)("Codigo")), cli.Rows(0))
        Lineas(Detalles("Alb_Id", Alb_Id, "A"), valorado, ValCDbl(a("RIva_Id")), "Albarán Nº " & Format(a("Numero"), "0000"))
        If valorado Then
            Fila({0, ANCHO}, fNormal, "")
            ' Junto 3 keeps Base, Cuota and Total together on one page.
            Fila(CTOT, fNormal, "Base Imponible", Txt(a("Base"), IMP)).Junto = 3
            Fila(CTOT, fNormal, "Cuota Iva", Txt(a("CuotaIVA"), IMP))
            Fila(CTOT, fGrande, "Total Albarán", Txt(a("Importe"), IMP) & " €")
        End If
        If Txt(a("ObservAlbImpr")) <> "" Then Parrafo("Observaciones : " & Txt(a("ObservAlbImpr")), fNormal)
        Exec("UPDATE Albaranes SET Impr = True WHERE Alb_Id = @p0", Alb_Id)
    End Sub

    ''' <summary>Un recibo con el dibujo de su ficha (frmFraRecibos.pnlRecibo), sin partirlo entre paginas.</summary>
    Private Sub Recibo(ByVal r As DataRow)
        ' Three columns of 240, 240 and 247 that fill the 727 width.
        Dim c3() As Integer = {0, 240, 240, 240, 480, 247}
        ' A Lugar column in QryDs takes precedence; otherwise the company's town is printed.
        Dim lugar As String = If(r.Table.Columns.Contains("Lugar"), Txt(r("Lugar")), regEmp.Poblacion)
        Dim importe As Double = ValCDbl(r("Importe"))
        '------------------------------------------------------------------
        Caja(c3, 34, fNegrita, "Recibo Nº" & vbLf & Txt(r("Numero")) & "   Plazo " & Txt(r("NPlazo")) & "/" & Txt(r("TPlazo")), "Lugar de Libramiento" & vbLf & lugar, "Importe" & vbLf & Format(importe, IMP) & " €").Junto = 6
        Caja(c3, 34, fNormal, "Fecha de Libramiento" & vbLf & Txt(r("Fecha"), "dd/MM/yyyy"), "Fecha de Vencimiento" & vbLf & Txt(r("Vto"), "dd/MM/yyyy"), "Estado" & vbLf & Txt(r("ERNombre")))
        Caja({0, ANCHO}, 34, fNormal, "La cantidad de" & vbLf & CNtoL(FormatNum(importe, 2, True), 2, True, "euros", "céntimos"))
        Caja({0, 200, 200, 150, 350, 377}, 34, fNormal, "Banco" & vbLf & Txt(r("Banco")), "BIC" & vbLf & Txt(r("BIC")), "IBAN" & vbLf & Txt(r("IBAN")))
        Caja({0, 363, 363, 364}, 72, fNormal,
             "Librado" & vbLf & "NIF : " & Txt(r("NIF")) & vbLf & Txt(r("CliNombre")) & vbLf & Txt(r("Direccion")) & vbLf & Txt(r("CodPostal")) & " " & Txt(r("Poblacion")) & " (" & Txt(r("Provincia")) & ")",
             "Librador" & vbLf & "NIF : " & regEmp.NIF & vbLf & regEmp.Cuenta & vbLf & regEmp.Direccion & vbLf & regEmp.CodPostal & " " & regEmp.Poblacion & " (" & regEmp.Provincia & ")")
        ' vbLf splits into two empty lines, so this spacer is two lines tall, while an empty text
        ' gives one.
        Fila({0, ANCHO}, fNormal, vbLf)
    End Sub

    ''' <summary>Los recibos de una remesa; con Cta, tambien la cuenta (y el mandato) de cada cliente.</summary>
    Private Sub Remesa(ByVal tbl As DataTable, ByVal conCta As Boolean)
        Dim myRow As DataRow
        Dim c() As Integer
        Dim cuenta As String
        '------------------------------------------------------------------
        If conCta Then
            ' With accounts there are five columns, and the account cell can hold up to three
            ' lines (bank and BIC, IBAN, mandate).
            c = {0, 85, 85, 85, 170, 195, 365, 265, 630, -97}
            Columnas(c, "Vencimiento", "Número", "Cliente / NIF", "Cuenta Bancaria", "Importe")
        Else
            c = {0, 85, 85, 90, 175, 40, 215, 290, 505, 90, 595, -132}
            Columnas(c, "Vencimiento", "Número", "Plazo", "Cliente", "NIF", "Importe")
        End If
        For Each myRow In tbl.Rows
            If conCta Then
                cuenta = Txt(myRow("Banco")) & "   BIC " & Txt(myRow("BIC")) & vbLf & "IBAN " & Txt(myRow("IBAN"))
                ' Only queries that return MandatoRef, such as the BancoRemesa one, get the
                ' mandate reference and date.
                If tbl.Columns.Contains("MandatoRef") Then cuenta += vbLf & "Mandato " & Txt(myRow("MandatoRef")) & "  " & Txt(myRow("MandatoFecha"), "dd/MM/yyyy")
                Fila(c, fNormal, Txt(myRow("Vto"), "dd/MM/yyyy"), Txt(myRow("Numero")) & vbLf & Txt(myRow("NPlazo")) & "/" & Txt(myRow("TPlazo")), Txt(myRow("CliNombre")) & vbLf & Txt(myRow("NIF")), cuenta, Txt(myRow("Importe"), IMP))
            Else
                Fila(c, fNormal, Txt(myRow("Vto"), "dd/MM/yyyy"), Txt(myRow("Numero")), Txt(myRow("NPlazo")) & "/" & Txt(myRow("TPlazo")), Txt(myRow("CliNombre")), Txt(myRow("NIF")), Txt(myRow("Importe"), IMP))
            End If
        Next
        ' The count and the sum are taken from the same table that was listed.
        Total("Recibos : " & tbl.Rows.Count, Suma(tbl))
    End Sub

    ''' <summary>Presupuesto, albaran o factura en blanco: cabecera, rejilla de lineas y totales vacios.</summary>
    Private Sub EnBlanco(ByVal titulo As String, ByVal pie1 As String, ByVal pie2 As String)
        Cabecera(titulo, "Número :" & vbLf & "Fecha :" & vbLf & "Cliente :", Nothing)
        ' The header boxes use the CLIN columns, so they line up with the empty grid below and
        ' with printed invoices.
        Caja(CLIN, 16, fNormal, "Código", "Concepto", "Unidades", "Precio", "% Dto", "Importe", "% Iva")
        ' Seven empty texts give seven empty boxes 5.2 inches tall, forming the columns where
        ' lines are written by hand.
        Caja(CLIN, 520, fNormal, "", "", "", "", "", "", "")
        Fila({0, ANCHO}, fNormal, "")
        ' Six boxes whose columns end at 430+297 = 727: base, % Iva, cuota, % rec, cuota and
        ' total.
        Caja({0, 110, 110, 60, 170, 100, 270, 60, 330, 100, 430, 297}, 40, fNormal, "Base Imp", "% Iva", "Cuota", "% Rec", "Cuota", "Total")
        Caja(CDOS, 70, fNormal, pie1, pie2)
    End Sub

    ''' <summary>
    ''' Orden de domiciliacion de adeudo directo SEPA (CORE o B2B) con los datos del acreedor (la
    ''' empresa y su identificador, del sufijo de la primera cuenta bancaria) y los del deudor en blanco.
    ''' </summary>
    Private Sub Mandato(ByVal b2b As Boolean)
        ' LIMIT 1 with ORDER BY CtaBanco_Id takes the account with the lowest id.
        Dim cta As DataTable = Tabla("SELECT SufijoRecibos FROM CtaBanco ORDER BY CtaBanco_Id LIMIT 1")
        Dim sufijo As String = If(cta.Rows.Count > 0, Txt(cta.Rows(0)("SufijoRecibos")), "")
        '------------------------------------------------------------------
        Fila({0, ANCHO}, fGrande, "Orden de domiciliación de adeudo directo SEPA " & If(b2b, "B2B", "CORE"))
        Fila({0, ANCHO}, fNormal, If(b2b, "SEPA Business-to-Business Direct Debit Mandate", "SEPA Core Direct Debit Mandate"))
        Fila({0, ANCHO}, fNormal, "")
        Caja({0, ANCHO}, 30, fNormal, "Referencia de la orden de domiciliación")
        ' The identifier is computed by frmFraRemesas from that suffix and the company NIF.
        Caja({0, ANCHO}, 30, fNegrita, "Identificador del acreedor" & vbLf & frmFraRemesas.IdentificadorAcreedorPresentadorSpain(sufijo, regEmp.NIF))
        Caja({0, ANCHO}, 30, fNegrita, "Nombre del acreedor" & vbLf & regEmp.Cuenta)
        Caja({0, ANCHO}, 30, fNormal, "Dirección" & vbLf & regEmp.Direccion)
        Caja(CDOS, 30, fNormal, "Código postal - Población - Provincia" & vbLf & regEmp.CodPostal & " - " & regEmp.Poblacion & " - " & regEmp.Provincia, "País" & vbLf & "España")
        Fila({0, ANCHO}, fNormal, "")
        If b2b Then
            ' The B2B text says the debtor has no right to a refund once the charge is made; the
            ' CORE text below grants a refund within eight weeks. Both wrap as paragraphs.
            Parrafo("Mediante la firma de esta orden de domiciliación, el deudor autoriza (A) al acreedor a enviar instrucciones a la entidad del deudor para adeudar su cuenta y (B) a la entidad para efectuar los adeudos en su cuenta siguiendo las instrucciones del acreedor. Esta orden de domiciliación está prevista para operaciones exclusivamente entre empresas y/o autónomos. El deudor no tiene derecho a que su entidad le reembolse una vez que se haya realizado el cargo en cuenta, pero puede solicitar a su entidad que no efectúe el adeudo en la cuenta hasta la fecha debida. Podrá obtener información detallada del procedimiento en su entidad financiera.", fNormal)
        Else
            Parrafo("Mediante la firma de esta orden de domiciliación, el deudor autoriza (A) al acreedor a enviar instrucciones a la entidad del deudor para adeudar su cuenta y (B) a la entidad para efectuar los adeudos en su cuenta siguiendo las instrucciones del acreedor. Como parte de sus derechos, el deudor está legitimado al reembolso por su entidad en los términos y condiciones del contrato suscrito con la misma. La solicitud de reembolso deberá efectuarse dentro de las ocho semanas que siguen a la fecha de adeudo en cuenta. Puede obtener información adicional sobre sus derechos en su entidad financiera.", fNormal)
        End If
        Fila({0, ANCHO}, fNormal, "")
        Caja({0, ANCHO}, 30, fNormal, "Nombre del deudor/es")
        Caja({0, ANCHO}, 30, fNormal, "Dirección del deudor")
        Caja(CDOS, 30, fNormal, "Código postal - Población - Provincia", "País del deudor")
        Caja({0, 200, 200, 527}, 30, fNormal, "Swift BIC", "Número de cuenta - IBAN")
        ' The check boxes are drawn as bracketed text inside the box, not as graphics.
        Caja(CDOS, 30, fNormal, "Tipo de pago" & vbLf & "[  ] Pago recurrente       [  ] Pago único", "Fecha - Localidad")
        Caja({0, ANCHO}, 80, fNormal, "Firma del deudor")
        Fila({0, ANCHO}, fNormal, "")
        Parrafo("TODOS LOS CAMPOS HAN DE SER CUMPLIMENTADOS OBLIGATORIAMENTE. UNA VEZ FIRMADA ESTA ORDEN DE DOMICILIACIÓN DEBE SER ENVIADA AL ACREEDOR PARA SU CUSTODIA.", fNegrita)
    End Sub
#End Region

#Region "Renglones"
    ''' <summary>
    ''' Builds a renglon without adding it to the document; it is used for rows that only appear as
    ''' repeated headers.
    ''' </summary>
    Private Function Nueva(ByVal cols() As Integer, ByVal fuente As Font, ByVal ParamArray textos() As String) As Renglon
        Dim r As New Renglon
        r.Cols = cols
        r.Fuente = fuente
        r.Textos = textos
        Return r
    End Function

    ''' <summary>
    ''' Every renglon added to the document goes through here: it takes the current mCab, takes the
    ''' pending page break and clears it, and is returned so the caller can set Junto or Parrafo.
    ''' </summary>
    Private Function Fila(ByVal cols() As Integer, ByVal fuente As Font, ByVal ParamArray textos() As String) As Renglon
        Dim r As Renglon = Nueva(cols, fuente, textos)
        r.Cab = mCab
        r.Salto = mSalto
        mSalto = False
        mRenglones.Add(r)
        Return r
    End Function

    ''' <summary>
    ''' Built on Fila, so a box also takes the current header and any pending page break.
    ''' </summary>
    Private Function Caja(ByVal cols() As Integer, ByVal alto As Single, ByVal fuente As Font, ByVal ParamArray textos() As String) As Renglon
        Dim r As Renglon = Fila(cols, fuente, textos)
        r.Caja = True
        r.Alto = alto
        Return r
    End Function

    Private Sub Parrafo(ByVal texto As String, ByVal fuente As Font)
        ' A single text across the full width; only Parrafo rows wrap, since Dibujar sets NoWrap
        ' on all the others.
        Fila({0, ANCHO}, fuente, texto).Parrafo = True
    End Sub

    ''' <summary>Titulo de listado: se repite, con la cabecera de columnas, en cada pagina.</summary>
    Private Sub Titulo(ByVal texto As String)
        ' The title rows carry no header themselves; they are added to the document and also kept
        ' in mTitulos for Columnas.
        mCab = Nothing
        mTitulos = New List(Of Renglon) From {Fila({0, 480, 480, -247}, fGrande, texto, Format(Today, "dd/MM/yyyy")), Fila({0, ANCHO}, fNormal, regEmp.Cuenta & "   NIF : " & regEmp.NIF), Fila({0, ANCHO}, fNormal, "")}
    End Sub

    Private Sub Columnas(ByVal cols() As Integer, ByVal ParamArray cabeceras() As String)
        mCab = Nothing
        ' The new list starts as a copy of the title rows, so every page of a listing repeats the
        ' title, the date, the company line and the blank line.
        mCab = New List(Of Renglon)(mTitulos)
        ' The column header and the rule are added to the document as they are created, and also
        ' into the same list that the following rows will carry as Cab.
        mCab.Add(Fila(cols, fNegrita, cabeceras))
        mCab.Add(Caja({0, ANCHO}, 1, fNormal, ""))
    End Sub

    Private Sub Total(ByVal texto As String, ByVal importe As String)
        ' The count and total rows carry no header, so a page that begins with them does not
        ' repeat the column headings.
        mCab = Nothing
        Caja({0, ANCHO}, 1, fNormal, "")
        Fila(CTOT, fNegrita, texto, importe)
    End Sub

    Private Function Suma(ByVal tbl As DataTable) As String
        Dim myRow As DataRow
        Dim s As Double = 0
        ' Each Importe goes through ValCDbl before it is added; an empty table sums to zero.
        For Each myRow In tbl.Rows
            s += ValCDbl(myRow("Importe"))
        Next
        Return Format(s, IMP)
    End Function

    Private Function Txt(ByVal valor As Object, Optional ByVal formato As String = "") As String
        ' Nothing and DBNull both give an empty string, so the callers can join fields without
        ' checking them.
        If valor Is Nothing OrElse IsDBNull(valor) Then Return ""
        If formato = "" Then Return CStr(valor)
        ' With a format, the value goes through Format, for example Txt(7, "0000") gives "0007"
        ' and a date with "dd/MM/yyyy" gives day/month/year.
        Return Format(valor, formato)
    End Function
#End Region

#Region "Datos"
    Private Function Tabla(ByVal sql As String, ByVal ParamArray valores() As Object) As DataTable
        Dim tbl As New DataTable
        Dim da As MySqlDataAdapter
        Dim i As Integer
        ' Sin consulta (la rejilla aun no se ha mostrado) no hay filas
        If sql = "" Then Return tbl
        da = New MySqlDataAdapter(sql, myConn)
        ' Parameter names follow their positions, @p0, @p1 and so on, matching the placeholders in
        ' the SQL; with no values UBound is -1 and the loop does not run.
        For i = 0 To UBound(valores)
            da.SelectCommand.Parameters.AddWithValue("@p" & i, valores(i))
        Next
        ' Fill opens the connection when it is closed and closes it again afterwards.
        da.Fill(tbl)
        da.Dispose()
        Return tbl
    End Function

    Private Sub Exec(ByVal sql As String, ByVal ParamArray valores() As Object)
        Dim cmd As New MySqlCommand(sql, myConn)
        ' Remembers whether the connection was open, so it is closed afterwards only if it was
        ' opened here.
        Dim abierta As Boolean = myConn.State = ConnectionState.Open
        Dim i As Integer
        For i = 0 To UBound(valores)
            cmd.Parameters.AddWithValue("@p" & i, valores(i))
        Next
        If Not abierta Then myConn.Open()
        cmd.ExecuteNonQuery()
        If Not abierta Then myConn.Close()
    End Sub
#End Region

#Region "Impresion"
    ''' <summary>
    ''' "Pantalla": vista previa (desde ella se imprime); "PDFCreator": la impresora PDFCreator, y el
    ''' programa PDFCreator guarda el archivo en la carpeta del programa; otro: impresora por defecto.
    ''' </summary>
    Private Sub Salida(ByVal destino As String, ByVal archivo As String)
        Dim pdf As PDFCreator._clsPDFCreator
        Dim fin As Date
        '------------------------------------------------------------------
        PrintDocument1.PrinterSettings = New PrinterSettings()
        If destino = "PDFCreator" Then PrintDocument1.PrinterSettings.PrinterName = "PDFCreator"
        ' Half an inch on each side, which is what ANCHO assumes.
        PrintDocument1.DefaultPageSettings.Margins = New Margins(50, 50, 50, 50)
        '------------------------------------------------------------------
        Select Case destino
            Case "Pantalla"
                ' Looked up only once; assigning it through WithEvents connects
                ' tbVista_ButtonClick. When the dialog has no ToolBar the result is Nothing, and
                ' the lookup is tried again on the next preview.
                If tbVista Is Nothing Then tbVista = PrintPreviewDialog1.Controls.OfType(Of ToolBar)().FirstOrDefault()
                PrintPreviewDialog1.Text = "Vista Previa - " & PrintDoc
                PrintPreviewDialog1.Document = PrintDocument1
                ' The same PrintDocument is reused between Shows, so the preview is told to render
                ' the pages again for the new renglones.
                PrintPreviewDialog1.PrintPreviewControl.InvalidatePreview()
                PrintPreviewDialog1.ShowDialog()
            Case "PDFCreator"
                ' The PDF engine is created through late-bound COM and driven only through its
                ' c-prefixed members.
                pdf = CreateObject("PDFCreator.clsPDFCreator")
                pdf.cStart("/NoProcessingAtStartup")
                pdf.cOption("UseAutosave") = 1
                pdf.cOption("UseAutosaveDirectory") = 1
                pdf.cOption("AutosaveDirectory") = strDirectorio
                pdf.cOption("AutosaveFilename") = archivo
                pdf.cOption("AutosaveFormat") = 0
                pdf.cClearCache()
                pdf.cPrinterStop = False
                ' Besides not showing a progress dialog, this controller type is what PrintPage
                ' checks to switch to drawing in points.
                PrintDocument1.PrintController = New StandardPrintController()
                PrintDocument1.Print()
                ' El archivo esta guardado cuando PDFCreator no tiene trabajos pendientes
                fin = Now.AddSeconds(60)
                Do While pdf.cCountOfPrintjobs > 0 And Now < fin
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Loop
                pdf.cClose()
            Case Else
                PrintDocument1.PrintController = New StandardPrintController()
                PrintDocument1.Print()
        End Select
    End Sub

    ''' <summary>
    ''' La vista previa de Mono tiene una barra (ToolBar) cuyo boton Imprimir no imprime: aqui
    ''' manda el documento a la impresora por defecto. La de .NET lleva un ToolStrip, no hay
    ''' barra que enganchar y su boton ya imprime.
    ''' </summary>
    Private Sub tbVista_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles tbVista.ButtonClick
        ' Saves the preview's controller and puts it back afterwards, so the preview goes on
        ' drawing in its own units.
        Dim pc As PrintController = PrintDocument1.PrintController
        ' Only the first button of the toolbar is handled here.
        If tbVista.Buttons.IndexOf(e.Button) <> 0 Then Exit Sub
        PrintDocument1.PrintController = New StandardPrintController()
        PrintDocument1.Print()
        PrintDocument1.PrintController = pc
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' Every pass, the preview rendering and each real print alike, restarts from the first
        ' renglon and page 1.
        mPos = 0
        mPagina = 0
    End Sub

    ''' <summary>
    ''' Dibuja los renglones que caben; los que no, van a la pagina siguiente, que empieza con la
    ''' cabecera (Cab) del renglon que sigue.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim x, y As Single
        ' The first renglon of this page; the break check below only applies after it, so every
        ' page draws at least one renglon and a renglon taller than a page cannot stop the
        ' printing from moving forward.
        Dim inicio As Integer = mPos
        Dim r As Renglon
        Dim alto As Single
        Dim i As Integer
        '------------------------------------------------------------------
        ' En la impresora se dibuja en puntos. Mono dibuja alli el texto mayor que su tamaño (como en
        ' pixeles de pantalla, 96 por pulgada, sobre puntos, 72): mEscala es lo que mide un texto en
        ' puntos en la pantalla entre lo que mide en la impresora, y vale 1 en la que lo dibuja a su
        ' tamaño. La vista previa dibuja en las unidades por defecto (centesimas de pulgada).
        If TypeOf PrintDocument1.PrintController Is StandardPrintController Then
            e.Graphics.PageUnit = GraphicsUnit.Point
            ' 72 points per inch, so 0.72 turns hundredths of an inch into points: ANCHO 727
            ' becomes 523.44.
            K = 0.72F
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                ' The reference text is measured on a 1×1 bitmap in pixels, turned into points
                ' with 72/DpiX, and divided by its width on the printer: if the printer measures
                ' it 4/3 as wide, mEscala is 0.75.
                mEscala = g.MeasureString("Página 0123456789", fTitulo).Width * 72 / g.DpiX / e.Graphics.MeasureString("Página 0123456789", fTitulo).Width
            End Using
        Else
            K = 1
            mEscala = 1
        End If
        x = e.MarginBounds.Left * K
        y = e.MarginBounds.Top * K
        mPagina += 1
        ' The page number goes at ANCHO-40 from the left margin, 14 hundredths below the bottom
        ' margin.
        e.Graphics.DrawString("Página " & mPagina, Letra(fPequeña), Brushes.Black, x + (ANCHO - 40) * K, (e.MarginBounds.Bottom + 14) * K)
        ' The header is repeated only on continuation pages: not on the first page, not when the
        ' next renglon starts a page of its own through Salto, and not when it has no Cab.
        If mPos > 0 AndAlso mPos < mRenglones.Count AndAlso Not mRenglones(mPos).Salto AndAlso mRenglones(mPos).Cab IsNot Nothing Then
            For Each r In mRenglones(mPos).Cab
                y = Dibujar(e.Graphics, r, x, y)
            Next
        End If
        '------------------------------------------------------------------
        Do While mPos < mRenglones.Count
            r = mRenglones(mPos)
            alto = 0
            ' Adds the heights of the Junto group, cut off at the end of the list: with Junto 4 at
            ' renglon 50 it measures renglones 50 to 53.
            For i = mPos To Math.Min(mPos + Math.Max(r.Junto - 1, 0), mRenglones.Count - 1)
                alto += AltoRenglon(e.Graphics, mRenglones(i))
            Next
            ' Ends the page when a forced break is reached or the group would go past the bottom
            ' margin, but never on the first renglon of the page.
            If mPos > inicio AndAlso (r.Salto OrElse y + alto > e.MarginBounds.Bottom * K) Then
                e.HasMorePages = True
                Exit Sub
            End If
            y = Dibujar(e.Graphics, r, x, y)
            mPos += 1
        Loop
        e.HasMorePages = False
    End Sub

    ''' <summary>Alto del renglon, en puntos.</summary>
    Private Function AltoRenglon(ByVal g As Graphics, ByVal r As Renglon) As Single
        ' A box has a fixed height; a paragraph is measured wrapped at ANCHO with the scaled font;
        ' any other row takes the font's line height times its most lines, plus 1.
        If r.Caja Then Return r.Alto * K
        If r.Parrafo Then Return g.MeasureString(r.Textos(0), Letra(r.Fuente), CInt(ANCHO * K)).Height + 2
        Return r.Fuente.GetHeight(g) * (r.Textos.Max(Function(t) t.Split(CChar(vbLf)).Length)) + 1
    End Function

    ''' <summary>La fuente f a escala (mEscala): con ella el texto sale en la impresora del tamaño de f.</summary>
    Private Function Letra(ByVal f As Font) As Font
        ' Returns the base font unchanged when no scaling is needed; otherwise it makes a new font
        ' each time.
        If mEscala = 1 Then Return f
        Return New Font(f.FontFamily, f.Size * mEscala, f.Style)
    End Function

    Private Function Dibujar(ByVal g As Graphics, ByVal r As Renglon, ByVal x As Single, ByVal y As Single) As Single
        Dim alto As Single = AltoRenglon(g, r)
        Dim sf As New StringFormat
        Dim rc As RectangleF
        Dim texto As String
        Dim i As Integer
        '------------------------------------------------------------------
        If Not r.Parrafo Then sf.FormatFlags = StringFormatFlags.NoWrap
        For i = 0 To UBound(r.Cols) Step 2
            ' The absolute value is the width; the sign only chooses the alignment, with negative
            ' aligned to the right.
            rc = New RectangleF(x + r.Cols(i) * K, y, Math.Abs(r.Cols(i + 1)) * K, alto)
            texto = If(i \ 2 <= UBound(r.Textos), r.Textos(i \ 2), "")
            sf.Alignment = If(r.Cols(i + 1) < 0, StringAlignment.Far, StringAlignment.Near)
            If r.Caja Then
                g.DrawRectangle(Pens.Black, rc.X, rc.Y, rc.Width, rc.Height)
                ' Only the first vbLf separates the label; every line after it is drawn 10 units
                ' below the top of the box in the row's font.
                If texto.Contains(vbLf) Then
                    g.DrawString(texto.Substring(texto.IndexOf(vbLf) + 1), Letra(r.Fuente), Brushes.Black, New RectangleF(rc.X + 3 * K, rc.Y + 10 * K, rc.Width - 6 * K, rc.Height - 6 * K), sf)
                    texto = texto.Substring(0, texto.IndexOf(vbLf))
                End If
                g.DrawString(texto, Letra(fPequeña), Brushes.Black, New RectangleF(rc.X + 3 * K, rc.Y + 1 * K, rc.Width - 6 * K, 11 * K), sf)
            ElseIf texto <> "" Then
                ' Plain text is inset 2 units on each side of its column, and empty cells draw
                ' nothing.
                g.DrawString(texto, Letra(r.Fuente), Brushes.Black, New RectangleF(rc.X + 2 * K, rc.Y, rc.Width - 4 * K, rc.Height + 6 * K), sf)
            End If
        Next
        ' Returns the y where the next renglon starts, which PrintPage and the header loop chain
        ' together.
        Return y + alto
    End Function
#End Region

End Class

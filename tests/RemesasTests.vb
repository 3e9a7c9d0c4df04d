Imports System.Xml

''' <summary>Facturacion > Remesas (frmFraRemesas) y su archivo SEPA.</summary>
<Collection("Programa")>
Public Class RemesasTests
    Implements IDisposable

    ''' <summary>
    ''' Each test ends by closing the database that Abrir started, so the next test begins with
    ''' fresh seed data.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>
    ''' Starts the database and seeds the receipts, then opens the form through the main menu on the
    ''' interface thread. The form is read from My.Forms inside the same Ui.Run because those
    ''' default instances belong to each thread.
    ''' </summary>
    Private Function Abrir() As frmFraRemesas
        Db.Arrancar()
        Cobros.Sembrar()
        Return Ui.Run(Function()
                          Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactRemesas.PerformClick()
                          Return Global.MDIFra.My.MyProject.Forms.frmFraRemesas
                      End Function)
    End Function

    ''' <summary>Nueva remesa con la cuenta de la empresa, el estado y el nombre automatico.</summary>
    Private Sub Nueva(ByVal f As frmFraRemesas)
        ' Both picks are queued before the list windows open. AlAbrir hands each pending action to
        ' the first open form of that type, so the IBAN pick must be queued before the status
        ' pick, matching the order of btnListCtaBanco then btnListER below.
        Listados.ElegirEnListado("IBAN", "ES9121000418450200051332")
        Listados.ElegirEnListado("Nombre", "Pendiente")
        Ui.Run(Sub()
                   f.TabControl1.SelectedIndex = 1
                   Ui.Pulsar(f.mnuRecNuevo)
                   f.btnListCtaBanco.PerformClick()
                   f.btnListER.PerformClick()
                   f.btnRemNombre.PerformClick()
               End Sub)
    End Sub

    ''' <summary>Mostrar los recibos, marcar los dados por su Numero y NPlazo, y pasarlos a la remesa.</summary>
    Private Sub MoverSel(ByVal f As frmFraRemesas, ParamArray recibos() As String)
        Ui.Run(Sub()
                   f.TabControl1.SelectedIndex = 2
                   f.btnMostrarRecibos.PerformClick()
                   For Each fila As DataGridViewRow In f.dgvRecibos.Rows
                       ' Each row is keyed as "Numero/NPlazo", for example "FRA 0001/1". Every
                       ' row's Sel mark is overwritten, so rows not named end up unmarked.
                       fila.Cells("Sel").Value = recibos.Contains(CStr(fila.Cells("Numero").Value) & "/" & CStr(fila.Cells("NPlazo").Value))
                   Next
                   ' Ui.Pulsar is used instead of PerformClick so that the toolbar's ItemClicked,
                   ' where the form handles these buttons, is raised.
                   Ui.Pulsar(f.mnuDetMovAbajo)
               End Sub)
    End Sub

    <Fact>
    Public Sub GuardarUneLosRecibosMovidosALaRemesa()
        Dim f = Abrir()
        Nueva(f)
        MoverSel(f, "FRA 0001/1", "FRA 0002/2")
        ' La lista de la pestaña Recibos con sus columnas (Mono las rehace al mostrar la pestaña)
        Assert.False(Ui.Run(Function() f.dgvRecibos.Columns("Rec_Id").Visible OrElse Not f.dgvRecibos.Columns("Importe").ReadOnly))
        ' The labels show the comma decimal separator. 246,25 is FRA 0001/1 (121.00) plus FRA
        ' 0002/2 (125.25).
        Assert.Equal("2", Ui.Run(Function() f.lblRemNumRecibos.Text))
        Assert.Equal("246,25", Ui.Run(Function() f.lblRemImporte.Text))
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGuardar))
        Dim rem1 = Db.Tabla("SELECT * FROM Remesas")
        Assert.Equal(1, rem1.Rows.Count)
        Assert.Equal(2, CInt(rem1.Rows(0)("NumRec")))
        Assert.Equal(246.25, CDbl(rem1.Rows(0)("Importe")))
        Assert.Equal(1, CInt(rem1.Rows(0)("CtaBanco_Id")))
        ' The due date stored for the remittance is expected to be the one Cobros.F(3, 31) gives.
        Assert.Equal(Cobros.F(3, 31), CDate(rem1.Rows(0)("FechaVto")))
        ' Ordering by Vto makes the joined list deterministic.
        Assert.Equal("FRA 0001/1,FRA 0002/2", String.Join(",", Db.Tabla("SELECT Numero, NPlazo FROM Recibos WHERE Rem_Id = @p0 ORDER BY Vto", rem1.Rows(0)("Rem_Id")).Rows.Cast(Of DataRow).Select(Function(r) r("Numero") & "/" & r("NPlazo"))))
        ' Whole-list equality proves that exactly these two boxes appeared, in this order. The
        ' save question was answered with its Yes button because Respuestas was empty.
        Assert.Equal(New String() {"La conexion esta abierta a la Base de Datos : BD01", "¿Desea Guardar los Datos?"}, Ui.Mensajes.ToArray())
        ' Imprimir > Remesa pasa la remesa activa a Impresos
        Ui.AlAbrir(Of PrintPreviewDialog)(Sub(d) d.Close())
        ' The preview registered just above closes itself as soon as it opens, so the print menu
        ' returns instead of waiting on a modal.
        Ui.Run(Sub() f.mnuImprRemesa.PerformClick())
        ' frmFraImpresos is read on the interface thread, where the print menu filled its default
        ' instance.
        Dim imp = Ui.Run(Function() Global.MDIFra.My.MyProject.Forms.frmFraImpresos)
        Assert.Equal("BancoRemesa", imp.PrintDoc)
        Assert.Equal(CLng(rem1.Rows(0)("Rem_Id")), imp.Numero)
    End Sub

    <Fact>
    Public Sub GenerarEscribeElArchivoSEPAConElAcreedorLosDeudoresYLosTotales()
        Dim f = Abrir()
        Nueva(f)
        MoverSel(f, "FRA 0001/1", "FRA 0002/1", "FRA 0002/2")
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGuardar))
        ' The output folder name includes Db.Puerto, and the folder is created before
        ' strDirectorio points the generator at it.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "remesas-" & Db.Puerto)
        IO.Directory.CreateDirectory(dir)
        strDirectorio = dir
        ' The name is read before generating because the expected file is that name plus ".xml".
        Dim nemo = Ui.Run(Function() f.txtRemNombre.Text)
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGenerar))
        Dim archivo = IO.Path.Combine(dir, nemo & ".xml")
        Assert.Contains("El Archivo " & nemo & ".xml se ha creado en :" & vbCrLf & vbCrLf & archivo, Ui.Mensajes)
        Dim x As New XmlDocument
        x.Load(archivo)
        Dim ns As New XmlNamespaceManager(x.NameTable)
        ns.AddNamespace("p", "urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")
        ' v joins the InnerText of every node matching the XPath with commas, so the assertions
        ' check both how many nodes there are and their order.
        Dim v = Function(xp As String) String.Join(",", x.SelectNodes(xp, ns).Cast(Of XmlNode).Select(Function(n) n.InnerText))
        ' ES + 98 - (7277788827142800 mod 97) = 40, sufijo 001, NIF de la empresa 72777888R
        Assert.Equal("ES4000172777888R", v("//p:GrpHdr/p:InitgPty/p:Id/*/p:Othr/p:Id"))
        ' Three payment blocks each repeat the creditor id, one block per collection date asserted
        ' below.
        Assert.Equal("ES4000172777888R,ES4000172777888R,ES4000172777888R", v("//p:PmtInf/p:CdtrSchmeId//p:Othr/p:Id"))
        Assert.Equal("3", v("//p:GrpHdr/p:NbOfTxs"))
        ' The totals use a dot decimal. 371.50 = 121.00 + 125.25 + 125.25.
        Assert.Equal("371.50", v("//p:GrpHdr/p:CtrlSum"))
        Assert.Equal("121.00,125.25,125.25", v("//p:DrctDbtTxInf/p:InstdAmt"))
        ' Both instalments of FRA 0002 share one debtor account and one mandate.
        Assert.Equal("ES7921000813610123456789,ES6000491500051234567892,ES6000491500051234567892", v("//p:DrctDbtTxInf/p:DbtrAcct/p:Id/p:IBAN"))
        Assert.Equal("MAND-0001,MAND-0002,MAND-0002", v("//p:DrctDbtTxInf//p:MndtId"))
        Assert.Equal("2023-05-10,2022-11-02,2022-11-02", v("//p:DrctDbtTxInf//p:DtOfSgntr"))
        Assert.Equal(String.Format("{0}-03-31,{0}-05-15,{0}-06-15", Cobros.Año), v("//p:PmtInf/p:ReqdColltnDt"))
        ' Only the first payment block's creditor account is checked.
        Assert.Equal("ES9121000418450200051332", v("//p:PmtInf[1]/p:CdtrAcct/p:Id/p:IBAN"))
    End Sub

    <Fact>
    Public Sub UnReciboEntraYSaleDeLaRemesaGuardada()
        Dim f = Abrir()
        Nueva(f)
        MoverSel(f, "FRA 0001/1", "FRA 0002/1")
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGuardar))
        ' Otra vez en la lista: Mostrar las remesas y abrir la guardada
        Ui.Run(Sub()
                   f.TabControl1.SelectedIndex = 0
                   f.chkRemFechaCreacion.Checked = True
                   f.btnMostrarRemesas.PerformClick()
                   ' Clicking the number cell opens the saved remittance, which loads its two
                   ' receipts into dgvRecRem.
                   Cobros.ClicCelda(f.dgvRemesas, "Numero", 0)
               End Sub)
        Assert.Equal(1, Ui.Run(Function() f.dgvRemesas.RowCount))
        Assert.Equal(2, Ui.Run(Function() f.dgvRecRem.RowCount))
        ' Un recibo ya remesado no entra en otra remesa
        Ui.Run(Sub()
                   f.TabControl1.SelectedIndex = 2
                   f.btnMostrarRecibos.PerformClick()
                   ' Row 0 of the receipt list is FRA 0001, already saved in remittance 1, so
                   ' moving it in is refused with the message asserted below.
                   f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", 0)
                   Ui.Pulsar(f.mnuDetMovArriba)
               End Sub)
        Assert.Contains("El Recibo FRA 0001 ya ha sido Remesado y no se puede incluir en otra Remesa" & vbCrLf & vbCrLf & "Puede Duplicar el Recibo si necesita volver a remesarlo", Ui.Mensajes)
        ' Sale FRA 0001 (Borrar Fila) y entra FRA 0002 2/2 (Mover Recibo Activo)
        Ui.Run(Sub()
                   f.dgvRecRem.CurrentCell = f.dgvRecRem("Numero", 0)
                   Ui.Pulsar(f.mnuDetBorrarFila)
                   ' After FRA 0001 leaves, row 2 of the receipt list is expected to be FRA 0002
                   ' 2/2.
                   f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", 2)
                   Ui.Pulsar(f.mnuDetMovArriba)
                   Ui.Pulsar(f.mnuRecGuardar)
               End Sub)
        Dim r = Db.Tabla("SELECT Numero, NPlazo, Rem_Id FROM Recibos ORDER BY Vto")
        Assert.True(IsDBNull(r.Rows(0)("Rem_Id")))
        Assert.Equal(1, CInt(r.Rows(1)("Rem_Id")))
        Assert.Equal(1, CInt(r.Rows(2)("Rem_Id")))
        ' 250.5 = 125.25 + 125.25, the two FRA 0002 instalments, now that FRA 0001 (121.00) is
        ' out.
        Assert.Equal(250.5, CDbl(Db.Valor("SELECT Importe FROM Remesas")))
    End Sub

    <Fact>
    Public Sub DuplicarYEliminarLaRemesaActivaConYSinSusRecibos()
        Dim f = Abrir()
        Nueva(f)
        MoverSel(f, "FRA 0001/1", "FRA 0002/1")
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGuardar))
        Dim nemo = CStr(Db.Valor("SELECT Numero FROM Remesas"))
        Ui.Run(Sub()
                   f.TabControl1.SelectedIndex = 0
                   f.btnMostrarRemesas.PerformClick()
                   Cobros.ClicCelda(f.dgvRemesas, "Numero", 0)
                   Ui.Pulsar(f.mnuRecDuplicar)
               End Sub)
        Dim lista = Ui.Run(Function() f.dgvRemesas.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Numero").Value)).ToList())
        ' Sorting makes the check independent of grid order. The copy's number is the original's
        ' with "COP" in front.
        Assert.Equal(New String() {"COP" & nemo, nemo}, lista.OrderBy(Function(n) n).ToArray())
        ' Duplicating also copies the two receipts, numbered with the COP prefix and attached to
        ' remittance 2.
        Assert.Equal(2L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos WHERE Numero LIKE 'COPFRA%' AND Rem_Id = 2")))
        ' La copia se va con sus recibos; la original se va y deja los suyos fuera de remesa
        Ui.Run(Sub()
                   ' IndexOf uses the list captured above, so it relies on the grid rows keeping
                   ' that order.
                   Cobros.ClicCelda(f.dgvRemesas, "Numero", lista.IndexOf("COP" & nemo))
                   Ui.Pulsar(f.mnuRecEliminarConRecibos)
               End Sub)
        Assert.Equal(1, Ui.Run(Function() f.dgvRemesas.RowCount))
        Ui.Run(Sub()
                   Cobros.ClicCelda(f.dgvRemesas, "Numero", 0)
                   ' The remaining original is deleted with the plain Eliminar option, which
                   ' leaves its receipts in the table.
                   Ui.Pulsar(f.mnuRecEliminar)
               End Sub)
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM Remesas")))
        Assert.Equal(3L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos WHERE Rem_Id IS NULL")))
        ' Three receipts in total means the two COP copies left with their remittance, and the
        ' three originals remain unattached.
        Assert.Equal(3L, CLng(Db.Valor("SELECT COUNT(*) FROM Recibos")))
    End Sub

    <Fact>
    Public Sub GenerarConUnClienteSinFechaDeMandatoAvisaDelErrorYNoDaElArchivoPorCreado()
        Dim f = Abrir()
        ' Clearing the mandate date of client 2 makes FRA 0002/1 carry a null date into the
        ' generator.
        Db.Exec("UPDATE Clientes SET MandatoFecha = NULL WHERE Cl_Id = 2")
        Nueva(f)
        MoverSel(f, "FRA 0002/1")
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGuardar))
        strDirectorio = IO.Path.GetTempPath()
        Ui.Run(Sub() Ui.Pulsar(f.mnuRecGenerar))
        ' The failure surfaces as a box whose text mentions DBNull, and no success message
        ' follows.
        Assert.Contains(Ui.Mensajes, Function(m) m.Contains("DBNull"))
        Assert.DoesNotContain(Ui.Mensajes, Function(m) m.Contains("se ha creado"))
    End Sub

    <Fact>
    Public Sub NuevoDatGuardaOtraRemesaConLaMismaCuentaYEstado()
        Dim f = Abrir()
        Nueva(f)
        MoverSel(f, "FRA 0001/1")
        Ui.Run(Sub()
                   Ui.Pulsar(f.mnuRecGuardar)
                   f.TabControl1.SelectedIndex = 1
                   ' NuevoDat starts another remittance. Financiada is set before btnRemNombre
                   ' builds the name.
                   Ui.Pulsar(f.mnuRecNuevoDat)
                   f.chkRemFinanciada.Checked = True
                   f.btnRemNombre.PerformClick()
               End Sub)
        Assert.Equal(0, Ui.Run(Function() f.dgvRecRem.RowCount))
        ' Borrar Todo vacia la remesa antes de elegir sus recibos
        MoverSel(f, "FRA 0002/1", "FRA 0002/2")
        Ui.Run(Sub()
                   Ui.Pulsar(f.mnuDetBorrarTodo)
                   f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", 2)
                   Ui.Pulsar(f.mnuDetMovArriba)
                   Ui.Pulsar(f.mnuRecGuardar)
               End Sub)
        Dim r = Db.Tabla("SELECT Numero, NumRec, Importe, CtaBanco_Id, ER_Id, Financiada FROM Remesas ORDER BY Rem_Id")
        Assert.Equal(2, r.Rows.Count)
        Assert.StartsWith("FSDD", CStr(r.Rows(1)("Numero")))
        ' Skip(1) drops Numero. The values then read NumRec 1, Importe 125,25, the same account
        ' and status ids, and Financiada True, joined with the current culture's comma.
        Assert.Equal("1|125,25|1|1|True", String.Join("|", r.Rows(1).ItemArray.Skip(1)))
        ' Ordered by Vto: FRA 0001/1 stays in remittance 1, FRA 0002/1 is in none, and FRA 0002/2
        ' is in remittance 2.
        Assert.Equal("1,,2", String.Join(",", Db.Tabla("SELECT Rem_Id FROM Recibos ORDER BY Vto").Rows.Cast(Of DataRow).Select(Function(x) x(0).ToString())))
    End Sub
End Class

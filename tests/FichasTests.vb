''' <summary>
''' Las fichas (menu Fichas): Empresa, Clientes, Productos, Formas de Pago, Tipos de Iva, Familias y
''' Cuentas de Ingresos, abiertas como las abre MDIFra (ShowDialog) o como las abre la factura para
''' elegir (Tag = "Salir").
''' </summary>
<Collection("Programa")>
Public Class FichasTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test and disposes it afterwards, so Db.Cerrar runs
    ''' once per test and closes whatever connection that test's Db.Arrancar opened.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>Escribe en una caja como el usuario: el texto y la tecla que marca la ficha cambiada.</summary>
    Private Shared Sub Escribir(ByVal caja As Control, ByVal texto As String)
        ' Setting Text alone never raises KeyDown, so the key event is sent separately below.
        caja.Text = texto
        ' OnKeyDown is protected on Control, so reflection is the only way to call it from
        ' outside. Passing Keys.A raises the box's KeyDown event exactly as a typed letter would,
        ' and any KeyDown handlers the form hooks to that box then run.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(caja, {New KeyEventArgs(Keys.A)})
    End Sub

    ''' <summary>
    ''' Presses the button with the given text on the form's ToolStrip named ToolStrip1. First
    ''' throws if the form has no such strip, which makes the test fail at once rather than press a
    ''' button on a different toolbar.
    ''' </summary>
    Private Shared Sub Pulsar(ByVal f As Form, ByVal texto As String)
        Ui.Pulsar(Ui.Todos(f).OfType(Of ToolStrip)().First(Function(b) b.Name = "ToolStrip1"), texto)
    End Sub

    ''' <summary>
    ''' Abre la ventana (ShowDialog desde abrir) y, ya abierta, hace lo que el usuario; si algo falla
    ''' la ventana se cierra igual y el fallo sale en la prueba.
    ''' </summary>
    Private Shared Sub EnVentana(Of TForm As Form)(ByVal abrir As Action, ByVal accion As Action(Of TForm))
        ' The action runs inside the form's opening callback, not on the test's own stack. Any
        ' exception is therefore kept here and rethrown once the window is gone, instead of
        ' escaping while the dialog is still up.
        Dim fallo As Exception = Nothing
        Ui.AlAbrir(Of TForm)(Sub(f)
                                 Try
                                     accion(f)
                                 Catch ex As Exception
                                     fallo = ex
                                 Finally
                                     ' Sin guardar: un guardado que no pasa dejaria la ventana abierta
                                     If Not f.IsDisposed AndAlso f.Visible Then Ui.Respuestas.Enqueue(DialogResult.No) : f.Close()
                                 End Try
                             End Sub)
        ' ShowDialog inside abrir blocks until the form closes. Because the Finally always closes
        ' a visible form, Run returns, and fallo already holds any failure by the time it is
        ' checked.
        Ui.Run(abrir)
        ' The form type name is added to the message so a failure says which window it came from;
        ' the original exception stays as InnerException.
        If fallo IsNot Nothing Then Throw New Exception("En " & GetType(TForm).Name & ": " & fallo.ToString(), fallo)
    End Sub

    ''' <summary>
    ''' menu receives the default MDIFra instance and returns the menu item to click. PerformClick
    ''' raises the same Click handler the user triggers, so the form opens just as it does from the
    ''' menu bar.
    ''' </summary>
    Private Shared Sub DesdeMenu(Of TForm As Form)(ByVal menu As Func(Of Global.MDIFra.MDIFra, ToolStripMenuItem), ByVal accion As Action(Of TForm))
        EnVentana(Of TForm)(Sub() menu(Global.MDIFra.My.MyProject.Forms.MDIFra).PerformClick(), accion)
    End Sub

    Private Shared Sub Elegir(ByVal lista As DataGridView, ByVal valor As String)
        ' This finds the first row whose Nombre cell equals valor and makes that cell current,
        ' which moves the grid's selection to that row. First throws if no row matches, so a
        ' misspelt value fails the test.
        lista.CurrentCell = lista("Nombre", lista.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Nombre").Value) = valor).Index)
    End Sub

    <Fact>
    Public Sub EmpresaGuardaSusDatosYSusCuentasDeBanco()
        Db.Arrancar()
        ' The constraint lets the database refuse names longer than 15 characters. "Banco de La
        ' Rioja" has 17 characters and is rejected, "Banco Uno" has 9, and "Banco Uno Rioja" has
        ' exactly 15, so it is the longest value that still passes.
        Db.Exec("ALTER TABLE CtaBanco ADD CONSTRAINT BancoCorto CHECK (CHAR_LENGTH(Banco) <= 15)")
        DesdeMenu(Of frmFraFichaEmpresa)(Function(m) m.mnuFichaEmpresas,
            Sub(f)
                Escribir(f.txtNombre, "Talleres Rioja")
                Pulsar(f, "Guardar")
                Ui.Pulsar(f.ToolStrip2, "Nuevo")
                f.txtBanco.Text = "Banco de La Rioja" : f.txtBIC.Text = "BANCESMMXXX" : f.txtIBAN.Text = "ES7620770024003102575766" : f.txtSufijoRecibos.Text = "000"
                ' La base rechaza el nombre largo: la cuenta que no se guardo no se envia otra vez
                Ui.Pulsar(f.ToolStrip2, "Guardar")
                f.txtBanco.Text = "Banco Uno"
                Ui.Pulsar(f.ToolStrip2, "Guardar")
                ' La cuenta nueva ya guardada se corrige en su fila: no se anade otra
                f.dgvCtaBanco.CurrentCell = f.dgvCtaBanco("Banco", 0)
                f.txtBanco.Text = "Banco Uno Rioja"
                Ui.Pulsar(f.ToolStrip2, "Guardar")
                ' GROUP_CONCAT over the whole table returns a single name. This proves the table
                ' holds exactly one account: the rejected insert left nothing behind, and the
                ' correction updated the saved row instead of adding a second one.
                Assert.Equal("Banco Uno Rioja", CStr(Db.Valor("SELECT GROUP_CONCAT(Banco) FROM CtaBanco")))
                ' The account is deleted here so that, at the end, CtaBanco is expected to be
                ' empty.
                Ui.Pulsar(f.ToolStrip2, "Eliminar")
                ' Sin NIF no se guarda al salir, y la ficha sigue abierta con lo escrito
                Escribir(f.txtNIF, "")
                Pulsar(f, "Salir")
                ' A form that is not disposed means Salir was refused because the NIF was empty.
                Assert.False(f.IsDisposed)
                Escribir(f.txtNIF, "B26000001")
                Pulsar(f, "Salir")
            End Sub)
        Assert.Contains("Debe introducir el NIF", Ui.Mensajes)
        ' The test only typed the name, yet Cuenta is expected to be that name followed by "Ap1
        ' Ap2". The two surname parts must therefore come from the company row that was already
        ' stored.
        Assert.Equal("Talleres Rioja Ap1 Ap2|B26000001", CStr(Db.Valor("SELECT CONCAT(Cuenta, '|', NIF) FROM Empresa")))
        Assert.Equal(0L, CLng(Db.Valor("SELECT COUNT(*) FROM CtaBanco")))
    End Sub

    <Fact>
    Public Sub ClientesCreaNavegaYEliminaUnCliente()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaClientes)(Function(m) m.mnuFichasClientes,
            Sub(f)
                ' Each inner array holds the code, NIF, first name and first surname of one
                ' client, and both clients are created through the Nuevo/Guardar cycle.
                For Each c In {({"CLI000001", "11111111H", "Ana", "Ruiz"}), ({"CLI000002", "22222222J", "Luis", "Gil"})}
                    Pulsar(f, "Nuevo")
                    Escribir(f.txtCodigo, c(0)) : Escribir(f.txtNIF, c(1)) : Escribir(f.txtNombre, c(2)) : Escribir(f.txtApellido1, c(3))
                    Pulsar(f, "Guardar")
                Next
                ' Inicio and Siguiente walk the clients in list order: the first client created,
                ' then the second.
                Pulsar(f, "Inicio")
                Assert.Equal("Ana", f.txtNombre.Text)
                Pulsar(f, "Siguiente")
                Assert.Equal("Luis", f.txtNombre.Text)
                ' Deleting the current (second) client is expected to leave the form showing the
                ' remaining one.
                Pulsar(f, "Eliminar")
                ' El cliente eliminado sale tambien del listado
                Assert.Equal(1, f.dgvList.RowCount)
                Assert.Equal("Ana", f.txtNombre.Text)
                Pulsar(f, "Salir")
            End Sub)
        Assert.Equal("CLI000001", CStr(Db.Valor("SELECT GROUP_CONCAT(Codigo) FROM Clientes")))
        ' No payment method is ever chosen on the form, so the new client is expected to be stored
        ' with the payment method named Contado.
        Assert.Equal("Contado", CStr(Db.Valor("SELECT FP.Nombre FROM Clientes INNER JOIN FP ON Clientes.FP_Id = FP.FP_Id")))
    End Sub

    <Fact>
    Public Sub ClientesMuestraElClienteGuardadoYNoTocaLoQueLaFichaNoEdita()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaClientes)(Function(m) m.mnuFichasClientes,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtCodigo, "CLI000002") : Escribir(f.txtNIF, "2J") : Escribir(f.txtNombre, "Zoe")
                Pulsar(f, "Guardar")
                ' These columns are changed directly in the database behind the open form. The
                ' later save of the telephone must keep them, which the final query checks as 5, 2
                ' and 3.
                Db.Exec("UPDATE Clientes SET dtCom = 5, NCopAlb = 2, NCopFra = 3")
                ' Ordenada por nombre, la lista no tiene al cliente nuevo al final
                f.dgvList.Sort(f.dgvList.Columns("Cuenta"), ComponentModel.ListSortDirection.Ascending)
                Pulsar(f, "Nuevo")
                Escribir(f.txtCodigo, "CLI000001") : Escribir(f.txtNIF, "1H") : Escribir(f.txtNombre, "Ana")
                Pulsar(f, "Guardar")
                Assert.Equal("Ana", f.txtNombre.Text)
                ' After the sort, Siguiente moves from the first client to the second, whose
                ' telephone is then edited and saved.
                Pulsar(f, "Siguiente")
                Escribir(f.txtTelefono, "941000000")
                Pulsar(f, "Guardar")
                ' Lo escrito y descartado al volver al listado no sigue en la ficha
                Escribir(f.txtNombre, "Zoa")
                ' The queued No answers the prompt that appears when the ficha is left with
                ' unsaved changes. Switching to the list tab and back then shows the stored name
                ' again.
                Ui.Respuestas.Enqueue(DialogResult.No)
                f.TabControl1.SelectedIndex = 0
                f.TabControl1.SelectedIndex = 1
                Assert.Equal("Zoe", f.txtNombre.Text)
                Pulsar(f, "Salir")
            End Sub)
        Assert.Equal("941000000|5|2|3", CStr(Db.Valor("SELECT CONCAT(Telefono1, '|', dtCom, '|', NCopAlb, '|', NCopFra) FROM Clientes WHERE Codigo = 'CLI000002'")))
    End Sub

    <Fact>
    Public Sub ClientesNoGuardaOtroClienteConElMismoCodigo()
        Db.Arrancar()
        ' A client with code CLI000001 already exists before the form opens, so the form's attempt
        ' to save the same code must be refused.
        Db.Exec("INSERT INTO Clientes (Codigo, Cuenta, Nombre, NIF, FP_Id, RIva_Id, CoIng_Id) VALUES ('CLI000001', 'Ana Ruiz', 'Ana', '1H', 1, 1, 1)")
        DesdeMenu(Of frmFraFichaClientes)(Function(m) m.mnuFichasClientes,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtCodigo, "CLI000001") : Escribir(f.txtNIF, "2J") : Escribir(f.txtNombre, "Luis")
                Pulsar(f, "Guardar")
                ' Sale sin guardar: guardar otra vez no cerraria la ficha
                Ui.Respuestas.Enqueue(DialogResult.No)
                Pulsar(f, "Salir")
            End Sub)
        Assert.Contains("No se pueden Grabar los datos." & vbCrLf & vbCrLf & "Ya existe un Cliente con ese Codigo.", Ui.Mensajes)
        ' Still one row: the refused client was not inserted.
        Assert.Equal(1L, CLng(Db.Valor("SELECT COUNT(*) FROM Clientes")))
    End Sub

    <Fact>
    Public Sub ClientesEligeLaCuentaDeIngresosEnSuFicha()
        Db.Arrancar()
        ' A second income account is added so there is a choice other than the one already stored.
        Db.Exec("INSERT INTO CoIngresos (Nombre, Bloq) VALUES ('Servicios', 0)")
        DesdeMenu(Of frmFraFichaClientes)(Function(m) m.mnuFichasClientes,
            Sub(f)
                Pulsar(f, "Nuevo")
                ' The picker opens modally from the button click below. Its handler must therefore
                ' be registered before the click, because control only returns to the test after
                ' the picker closes.
                Ui.AlAbrir(Of frmFraFichaCoIng)(Sub(c)
                                                    Elegir(c.dgvList, "Servicios")
                                                    Pulsar(c, "Aceptar")
                                                End Sub)
                f.TabControl1.SelectedTab = f.TabPage3
                f.btnListCoIng.PerformClick()
                ' Once the picker closes with Aceptar, the chosen name is expected to be copied
                ' into txtCoIng.
                Assert.Equal("Servicios", f.txtCoIng.Text)
                Escribir(f.txtCodigo, "CLI000001") : Escribir(f.txtNIF, "1H") : Escribir(f.txtNombre, "Ana")
                Pulsar(f, "Guardar")
                Pulsar(f, "Salir")
            End Sub)
        Assert.Equal("Servicios", CStr(Db.Valor("SELECT CoIngresos.Nombre FROM Clientes INNER JOIN CoIngresos ON Clientes.CoIng_Id = CoIngresos.CoIng_Id")))
    End Sub

    <Fact>
    Public Sub CuentasDeIngresosGuardaUnaCuentaNuevaUnaVez()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaCoIng)(Function(m) m.mnuFichasCoIngresos,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtNombre, "Servicios")
                Pulsar(f, "Guardar")
                ' Two rows: the account already stored ("Venta de Mercaderias") plus the one just
                ' saved, not three.
                Assert.Equal(2, f.dgvList.RowCount)
                Assert.Equal("Servicios", f.txtFicha.Text)
                Pulsar(f, "Salir")
            End Sub)
        ' Ordering by CoIng_Id shows the stored account first and the new one once after it. The
        ' single save inserted exactly one row.
        Assert.Equal("Venta de Mercaderias,Servicios", CStr(Db.Valor("SELECT GROUP_CONCAT(Nombre ORDER BY CoIng_Id) FROM CoIngresos")))
    End Sub

    <Fact>
    Public Sub CuentasDeIngresosMuestraLoGuardadoYNoReenviaLoQueNoSeGuardo()
        Db.Arrancar()
        ' The limit is 20 characters. "Servicios de taller 2" has 21 and is rejected, while
        ' "Servicios" has 9 and is accepted.
        Db.Exec("ALTER TABLE CoIngresos ADD CONSTRAINT NombreCorto CHECK (CHAR_LENGTH(Nombre) <= 20)")
        DesdeMenu(Of frmFraFichaCoIng)(Function(m) m.mnuFichasCoIngresos,
            Sub(f)
                ' Un Nuevo dejado al volver al listado no queda como nombre de la cuenta
                Pulsar(f, "Nuevo")
                f.TabControl1.SelectedIndex = 0
                f.TabControl1.SelectedIndex = 1
                ' Returning to the ficha shows the current row's name, "Venta de Mercaderias", not
                ' the blank left by Nuevo.
                Assert.Equal("Venta de Mercaderias", f.txtNombre.Text)
                ' Ordenada por nombre, la cuenta nueva no va al final; la base rechaza el nombre largo
                f.dgvList.Sort(f.dgvList.Columns("Nombre"), ComponentModel.ListSortDirection.Ascending)
                Pulsar(f, "Nuevo")
                Escribir(f.txtNombre, "Servicios de taller 2")
                Pulsar(f, "Guardar")
                Escribir(f.txtNombre, "Servicios")
                Pulsar(f, "Guardar")
                ' After the rejected save and the good one, the ficha shows the accepted name. The
                ' final query confirms that only that name was added.
                Assert.Equal("Servicios", f.txtFicha.Text)
                Pulsar(f, "Salir")
            End Sub)
        Assert.Equal("Venta de Mercaderias,Servicios", CStr(Db.Valor("SELECT GROUP_CONCAT(Nombre ORDER BY CoIng_Id) FROM CoIngresos")))
    End Sub

    <Fact>
    Public Sub ProductosCreaUnProductoConSuFamiliaYSuIva()
        Db.Arrancar()
        Db.Exec("INSERT INTO Familias (Nombre, Bloq) VALUES ('Bebidas', 0)")
        Db.Exec("INSERT INTO Iva (Nombre, Iva, Rec, Bloq) VALUES ('General', 21, 5.2, 0)")
        DesdeMenu(Of frmFraFichaProductos)(Function(m) m.mnuFichasProductos,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtCodigo, "BEB000001") : Escribir(f.txtNombre, "Agua 1,5 l") : Escribir(f.txtPrecio, "0,80")
                ' The choice of the row named Bebidas is prepared before btnListFam is clicked,
                ' because the listing that button opens is answered as soon as it appears.
                Listados.ElegirEnListado("Nombre", "Bebidas")
                f.btnListFam.PerformClick()
                ' Same pattern for the VAT picker: the handler is registered first, then the
                ' button click opens the picker and the handler chooses "General".
                Ui.AlAbrir(Of frmFraFichaIVA)(Sub(i)
                                                  Elegir(i.dgvList, "General")
                                                  Pulsar(i, "Aceptar")
                                              End Sub)
                f.btnListIva.PerformClick()
                Assert.Equal("Bebidas", f.txtFam.Text)
                Assert.Equal("General", f.txtIva.Text)
                Pulsar(f, "Guardar")
                ' After saving, txtFicha is expected to join the code and name with " - ".
                Assert.Equal("BEB000001 - Agua 1,5 l", f.txtFicha.Text)
                Pulsar(f, "Salir")
            End Sub)
        Dim p = Db.Tabla("SELECT Productos.*, Familias.Nombre AS Fam, Iva.Nombre AS Tipo FROM Productos, Familias, Iva WHERE Productos.Fam_Id = Familias.Fam_Id AND Productos.Iva_Id = Iva.Iva_Id AND Codigo = 'BEB000001'").Rows(0)
        ' The price typed as "0,80" is stored as 0.8. CStr formats it with the current culture's
        ' comma separator, giving "0,8".
        Assert.Equal({"Agua 1,5 l", "Bebidas", "General", "0,8"}, {p("Nombre"), p("Fam"), p("Tipo"), CStr(p("Precio"))})
    End Sub

    <Fact>
    Public Sub ProductosSinFamiliaNoSeGuarda()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaProductos)(Function(m) m.mnuFichasProductos,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtCodigo, "BEB000001") : Escribir(f.txtNombre, "Agua")
                Pulsar(f, "Guardar")
                Pulsar(f, "Salir")
            End Sub)
        Assert.Contains("Debe seleccionar una Familia", Ui.Mensajes)
        ' The count stays at 1, so a product row already exists before the test and the new one
        ' was not added.
        Assert.Equal(1L, CLng(Db.Valor("SELECT COUNT(*) FROM Productos")))
    End Sub

    ''' <summary>La factura abre la ficha con Tag = "Salir": elegir llena regProd con la familia y el tipo.</summary>
    <Fact>
    Public Sub ProductosElegirDesdeLaFacturaLlenaRegProd()
        Db.Arrancar()
        Db.Exec("INSERT INTO Familias (Nombre, Bloq) VALUES ('Bebidas', 0)")
        Db.Exec("INSERT INTO Iva (Nombre, Iva, Rec, Bloq) VALUES ('General', 21, 5.2, 0)")
        ' Iva_Id 2 and Fam_Id 2 refer to the rows inserted just above. The expected values below
        ' are the family Bebidas and a rate of 21.
        Db.Exec("INSERT INTO Productos (Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES ('BEB000001', 'Agua', 2, 0.8, 5, 2, 2, 0)")
        Dim abrir = Sub()
                        ' The Tag is set on the default instance before ShowDialog, because it is
                        ' what puts the form in choose-and-return mode instead of plain editing.
                        Global.MDIFra.My.MyProject.Forms.frmFraFichaProductos.Tag = "Salir"
                        Global.MDIFra.My.MyProject.Forms.frmFraFichaProductos.ShowDialog()
                    End Sub
        EnVentana(Of frmFraFichaProductos)(abrir, Sub(f)
                                                      Elegir(f.dgvList, "Agua")
                                                      Pulsar(f, "Aceptar")
                                                  End Sub)
        ' SelectItem and regProd are shared state that the form fills when a row is accepted. Here
        ' they are read back after the dialog has closed.
        Assert.True(SelectItem)
        Assert.Equal({"BEB000001", "Agua", "Bebidas", "21", "0,8", "5"}, {regProd.Codigo, regProd.Nombre, regProd.FNombre, CStr(regProd.Iva), CStr(regProd.Precio), CStr(regProd.Dto)})
        Assert.Equal(2L, regProd.Fam_Id)

        ' Salir no elige nada
        EnVentana(Of frmFraFichaProductos)(abrir, Sub(f) Pulsar(f, "Salir"))
        ' Opened a second time and left with Salir, the form leaves SelectItem False. The flag
        ' from the earlier choice does not carry over.
        Assert.False(SelectItem)
    End Sub

    <Fact>
    Public Sub FormasDePagoCreaUnaDeTresPlazos()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaFP)(Function(m) m.mnuFichasFP,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtNombre, "30-60-90") : Escribir(f.txtPlazos, "3") : Escribir(f.txtPDias, "30") : Escribir(f.txtMDias, "30")
                Pulsar(f, "Guardar")
                Pulsar(f, "Salir")
            End Sub)
        Dim fp = Db.Tabla("SELECT * FROM FP WHERE Nombre = '30-60-90'").Rows(0)
        ' Only the name, the number of instalments and the two day counts were typed. DM is
        ' expected to be stored as "D" and Bloq as False without being set on the form.
        Assert.Equal({"3", "30", "30", "D", "False"}, {CStr(fp("Plazos")), CStr(fp("PDias")), CStr(fp("MDias")), CStr(fp("DM")), CStr(fp("Bloq"))})
    End Sub

    ''' <summary>Las facturas calculan con LIva: un tipo nuevo o cambiado se ve sin volver a conectar.</summary>
    <Fact>
    Public Sub TiposDeIvaCambiaLaTablaConLaQueCalculanLasFacturas()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaIVA)(Function(m) m.mnuFichasIVA,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtNombre, "General") : Escribir(f.txtIva, "21") : Escribir(f.txtRec, "5,2")
                Pulsar(f, "Guardar")
                Escribir(f.txtIva, "22")
                Pulsar(f, "Guardar")
                Pulsar(f, "Salir")
            End Sub)
        ' Single throws if the in-memory list holds the name zero times or more than once. Two
        ' saves therefore changed the one entry instead of adding a second.
        Dim tipo = LIva.Single(Function(i) i.Nombre = "General")
        Assert.Equal(CLng(Db.Valor("SELECT Iva_Id FROM Iva WHERE Nombre = 'General'")), tipo.Iva_Id)
        ' The list holds the edited rate of 22 (not the first 21) and the id of the database row,
        ' so it was refreshed from the table.
        Assert.Equal({22.0F, 5.2F}, {tipo.Iva, tipo.Rec})
        Assert.Equal("5,2", CStr(Db.Valor("SELECT Rec FROM Iva WHERE Nombre = 'General'")))
    End Sub

    <Fact>
    Public Sub FamiliasCreaUnaFamilia()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaFam)(Function(m) m.mnuFichasFamilias,
            Sub(f)
                Pulsar(f, "Nuevo")
                Escribir(f.txtNombre, "Bebidas") : Escribir(f.txtNemo, "BEB")
                Pulsar(f, "Guardar")
                Assert.Equal(2, f.dgvList.RowCount)
                Pulsar(f, "Salir")
            End Sub)
        Assert.Equal("BEB", CStr(Db.Valor("SELECT Nemo FROM Familias WHERE Nombre = 'Bebidas'")))
    End Sub

    ''' <summary>Las filas internas (Bloq) de las que dependen las facturas no se modifican ni se eliminan.</summary>
    <Fact>
    Public Sub LasFilasInternasNoSeModificanNiSeEliminan()
        Db.Arrancar()
        DesdeMenu(Of frmFraFichaFam)(Function(m) m.mnuFichasFamilias,
            Sub(f)
                ' TEXT is the family with Fam_Id 1, which is marked internal, so Eliminar must
                ' show a message and keep it.
                Elegir(f.dgvList, "TEXT")
                Pulsar(f, "Eliminar")
                Pulsar(f, "Salir")
            End Sub)
        DesdeMenu(Of frmFraFichaIVA)(Function(m) m.mnuFichasIVA,
            Sub(f)
                Elegir(f.dgvList, "Exento")
                Pulsar(f, "Aceptar")
                ' An attempt to change the internal Exento rate to 4. The final check expects
                ' Iva_Id 1 still to hold 0.
                Escribir(f.txtIva, "4")
                Pulsar(f, "Guardar")
                Pulsar(f, "Eliminar")
                Pulsar(f, "Salir")
            End Sub)
        Assert.Contains("Esta Familia es Interna y no se puede Eliminar.", Ui.Mensajes)
        Assert.Contains("Este Tipo de Iva es Interno y no se puede Modificar.", Ui.Mensajes)
        Assert.Contains("Este Tipo de Iva es Interno y no se puede Eliminar.", Ui.Mensajes)
        Assert.Equal("TEXT|0", CStr(Db.Valor("SELECT CONCAT((SELECT Nombre FROM Familias WHERE Fam_Id = 1), '|', (SELECT Iva FROM Iva WHERE Iva_Id = 1))")))
    End Sub
End Class

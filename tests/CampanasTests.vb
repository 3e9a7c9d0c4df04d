''' <summary>Facturacion > Campañas: la ventana de campañas y sus lineas en la factura.</summary>
<Collection("Programa")>
Public Class CampanasTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    ''' <summary>
    ''' Pulsa un boton de barra como el raton: Mono no lanza ItemClicked de la barra con PerformClick,
    ''' asi que se lanza como lo hace su clic (ToolStrip.OnItemClicked).
    ''' </summary>
    Public Shared Sub Pulsar(ByVal boton As ToolStripItem)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(boton.Owner, {New ToolStripItemClickedEventArgs(boton)})
    End Sub

    ''' <summary>Escribe en una celda como el usuario: entra en edicion, teclea y sale (CellEndEdit).</summary>
    Public Shared Sub Escribir(ByVal g As DataGridView, ByVal columna As String, ByVal fila As Integer, ByVal texto As String)
        g.CurrentCell = g(columna, fila)
        g.BeginEdit(True)
        g.EditingControl.Text = texto
        g.EndEdit()
    End Sub

    ''' <summary>Abre Facturacion > Campañas (modal); la accion se hace con la ventana abierta, que luego se cierra con Salir.</summary>
    Public Shared Sub EnCampañas(ByVal accion As Action(Of frmFraCampañas))
        Ui.AlAbrir(Of frmFraCampañas)(Sub(f)
                                          accion(f)
                                          Pulsar(f.mnuFichaSalir)
                                      End Sub)
        Ui.Run(Sub() Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactCampañas.PerformClick())
    End Sub

    Private Function Lineas() As String
        Return String.Join("; ", Db.Tabla("SELECT Linea, Concepto, Importe FROM CDFra ORDER BY CDFra_Id").Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1) & " " & r(2)))
    End Function

    <Fact>
    Public Sub UnaCampañaNuevaSeGuardaConSusLineasEnOrden()
        Db.Arrancar()
        EnCampañas(Sub(f)
                       Pulsar(f.mnuFichaNuevo)
                       f.txtNombre.Text = "Navidad"
                       f.txtDoc.Text = "F"
                       Escribir(f.dgvDetalles, "Concepto", 0, "Felices fiestas")
                       Escribir(f.dgvDetalles, "Concepto", 2, "Oferta")
                       Ui.Respuestas.Enqueue(DialogResult.Yes)
                       Pulsar(f.mnuFichaGuardar)
                   End Sub)
        Assert.Equal("Navidad F", CStr(Db.Valor("SELECT CONCAT(Nombre, ' ', Doc) FROM CFra")))
        Assert.Equal("1 Felices fiestas 0; 2 Oferta 0", Lineas())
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
End Class

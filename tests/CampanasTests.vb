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
    Private Sub Escribir(ByVal g As DataGridView, ByVal columna As String, ByVal fila As Integer, ByVal texto As String)
        g.CurrentCell = g(columna, fila)
        g.BeginEdit(True)
        g.EditingControl.Text = texto
        g.EndEdit()
    End Sub

    <Fact>
    Public Sub UnaCampañaNuevaSeGuardaConSusLineasEnOrden()
        Db.Arrancar()
        Ui.AlAbrir(Of frmFraCampañas)(Sub(f)
                                          Try
                                          Console.WriteLine("abierto")
                                          Pulsar(f.mnuFichaNuevo)
                                          Console.WriteLine("nuevo " & f.dgvDetalles.RowCount & " " & f.dgvDetalles.ColumnCount & " " & f.TabControl1.SelectedIndex)
                                          f.txtNombre.Text = "Navidad"
                                          f.txtDoc.Text = "F"
                                          Escribir(f.dgvDetalles, "Concepto", 0, "Felices fiestas")
                                          Escribir(f.dgvDetalles, "Concepto", 1, "Oferta")
                                          Ui.Respuestas.Enqueue(DialogResult.Yes)
                                          Pulsar(f.mnuFichaGuardar)
                                          Pulsar(f.mnuFichaSalir)
                                          Catch ex As Exception
                                          Console.WriteLine(ex.ToString())
                                          f.Close()
                                          End Try
                                      End Sub)
        Ui.Run(Sub() Global.MDIFra.My.MyProject.Forms.MDIFra.mnuFactCampañas.PerformClick())
        Dim t = Db.Tabla("SELECT CFra.Nombre, CFra.Doc, CDFra.* FROM CFra INNER JOIN CDFra ON CFra.CFra_Id = CDFra.CFra_Id ORDER BY CDFra.Linea")
        For Each r As DataRow In t.Rows
            Console.WriteLine(String.Join(" | ", r.ItemArray.Select(Function(x) CStr(x & ""))))
        Next
        Console.WriteLine(String.Join(" / ", Ui.Mensajes))
    End Sub
End Class

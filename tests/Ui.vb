Imports System.Threading

''' <summary>
''' Hilo de interfaz para las pruebas: todas las ventanas del programa (y sus instancias por
''' defecto de My.Forms, que son de cada hilo) viven en un solo hilo con su bucle de mensajes.
''' Un temporizador en ese hilo contesta los cuadros modales (MsgBox y los formularios que
''' la prueba indique) para que nada se quede esperando a una persona.
''' </summary>
Public Module Ui
    Private hilo As Thread
    Private marshal As Control
    Private WithEvents reloj As System.Windows.Forms.Timer
    Private ReadOnly contestando As New HashSet(Of Form)
    Private ReadOnly pendientes As New List(Of KeyValuePair(Of Type, Action(Of Form)))

    ''' <summary>Textos de los MsgBox que se han contestado, en orden.</summary>
    Public ReadOnly Mensajes As New List(Of String)
    ''' <summary>Boton con que se contesta el siguiente MsgBox (por defecto el primero: OK/Si).</summary>
    Public Respuestas As New Queue(Of DialogResult)

    Public Sub Run(ByVal accion As Action)
        Arrancar()
        Dim fallo As Exception = Nothing
        marshal.Invoke(New MethodInvoker(Sub()
                                              Try
                                                  accion()
                                              Catch ex As Exception
                                                  fallo = ex
                                              End Try
                                          End Sub))
        If fallo IsNot Nothing Then Throw New Exception("En el hilo de interfaz: " & fallo.ToString(), fallo)
    End Sub

    Public Function Run(Of T)(ByVal funcion As Func(Of T)) As T
        Dim r As T
        Run(Sub() r = funcion())
        Return r
    End Function

    ''' <summary>Cuando se abra un formulario del tipo dado, se le aplica la accion (una vez).</summary>
    Public Sub AlAbrir(Of TForm As Form)(ByVal accion As Action(Of TForm))
        SyncLock pendientes
            pendientes.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(TForm), Sub(f) accion(CType(f, TForm))))
        End SyncLock
    End Sub

    ''' <summary>Deja correr el bucle de mensajes un rato (desde el hilo de la prueba).</summary>
    Public Sub Esperar(Optional ByVal ms As Integer = 200)
        Run(Sub()
                Dim fin = DateTime.Now.AddMilliseconds(ms)
                While DateTime.Now < fin
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
            End Sub)
    End Sub

    Private Sub Arrancar()
        If hilo IsNot Nothing Then Return
        Dim listo As New ManualResetEvent(False)
        hilo = New Thread(Sub()
                              marshal = New Control()
                              marshal.CreateControl()
                              Dim h = marshal.Handle
                              reloj = New System.Windows.Forms.Timer With {.Interval = 50}
                              reloj.Start()
                              listo.Set()
                              Application.Run()
                          End Sub)
        hilo.SetApartmentState(ApartmentState.STA)
        hilo.IsBackground = True
        hilo.Start()
        listo.WaitOne()
    End Sub

    Private Sub reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles reloj.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                If Not contestando.Contains(f) Then
                    contestando.Add(f)
                    marshal.BeginInvoke(New Action(Of Form)(AddressOf Contestar), f)
                End If
                Continue For
            End If
            Dim accion As Action(Of Form) = Nothing
            SyncLock pendientes
                Dim i = pendientes.FindIndex(Function(p) p.Key Is f.GetType())
                If i >= 0 Then
                    accion = pendientes(i).Value
                    pendientes.RemoveAt(i)
                End If
            End SyncLock
            ' Fuera del Tick: un modal abierto por la accion no debe parar el reloj
            If accion IsNot Nothing Then marshal.BeginInvoke(accion, f)
        Next
    End Sub

    Private Sub Contestar(ByVal caja As Form)
        Dim texto = String.Join(" ", Todos(caja).OfType(Of Label)().Select(Function(l) l.Text))
        If texto.Trim() = "" Then texto = caja.Text
        ' El MessageBoxForm de Mono pinta el texto sin Label: se lee de su campo privado
        Dim campo = caja.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If campo IsNot Nothing Then texto = CStr(campo.GetValue(caja))
        Mensajes.Add(texto)
        Dim quiero = If(Respuestas.Count > 0, Respuestas.Dequeue(), DialogResult.None)
        Dim botones = Todos(caja).OfType(Of Button)().ToList()
        ' Los botones del MsgBox de Mono no llevan DialogResult: se reconocen por su texto (Yes, No, ...)
        Dim boton = botones.FirstOrDefault(Function(b) quiero <> DialogResult.None AndAlso (b.DialogResult = quiero OrElse b.Text.Replace("&", "") = quiero.ToString()))
        If boton Is Nothing Then boton = botones.FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK OrElse b.DialogResult = DialogResult.Yes)
        If boton Is Nothing Then boton = botones.FirstOrDefault()
        If boton IsNot Nothing Then boton.PerformClick() Else caja.Close()
    End Sub

    ''' <summary>
    ''' Un clic de raton en un boton de barra: levanta el ItemClicked de la barra, donde el programa
    ''' atiende sus botones (en Mono PerformClick no lo levanta), y el Click del boton.
    ''' </summary>
    Public Sub Pulsar(ByVal boton As ToolStripItem)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(boton.Owner, {New ToolStripItemClickedEventArgs(boton)})
        boton.PerformClick()
    End Sub

    ''' <summary>Pulsa el boton de la barra que tiene ese texto.</summary>
    Public Sub Pulsar(ByVal barra As ToolStrip, ByVal texto As String)
        Pulsar(barra.Items.Cast(Of ToolStripItem)().First(Function(b) b.Text = texto))
    End Sub

    Public Function Todos(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(h) {h}.Concat(Todos(h)))
    End Function
End Module

''' <summary>
''' Lo que hace el usuario en el listado de seleccion (frmFraListados): cuando se abra, elige la
''' fila cuya columna dada tiene el valor dado (o ninguna, con Escape, si valor es Nothing).
''' </summary>
Public Module Listados
    Public Sub ElegirEnListado(ByVal columna As String, ByVal valor As String)
        Ui.AlAbrir(Of frmFraListados)(Sub(f)
                                          If valor Is Nothing Then
                                              f.Close()
                                              Return
                                          End If
                                          For Each fila As DataGridViewRow In f.dgvListado.Rows
                                              If CStr(fila.Cells(columna).Value & "") = valor Then
                                                  f.dgvListado.CurrentCell = fila.Cells(columna)
                                                  f.btnAceptar.PerformClick()
                                                  Return
                                              End If
                                          Next
                                          Throw New Exception("El listado no tiene " & columna & " = " & valor)
                                      End Sub)
    End Sub
End Module

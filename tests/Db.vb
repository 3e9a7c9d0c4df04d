''' <summary>
''' La base de datos de las pruebas: la MariaDB local de db/start-db.sh (puerto MDIFRA_DB_PORT),
''' vaciada y creada de nuevo desde db/schema.sql, y la conexion del programa abierta a traves de
''' frmFraConfig tal como la abre MDIFra al arrancar.
''' </summary>
Public Module Db
    Public ReadOnly Property Puerto As String
        Get
            Return If(Environment.GetEnvironmentVariable("MDIFRA_DB_PORT"), "3306")
        End Get
    End Property

    ''' <summary>El codigo de 36 caracteres de frmFraConfig para 127.0.0.1 y el puerto local.</summary>
    Public ReadOnly Property Codigo As String
        Get
            Return "0030127001000000100000010001004" & Puerto & "0"
        End Get
    End Property

    Private ReadOnly Property Cadena As String
        Get
            Return "Server=127.0.0.1;Port=" & Puerto & ";Database=ADBD01;Uid=mdifra;Pwd=adcd1234;SslMode=None;AllowPublicKeyRetrieval=true"
        End Get
    End Property

    ''' <summary>Borra y vuelve a crear ADBD01 con el esquema del programa.</summary>
    Public Sub Reset()
        Dim esquema = IO.File.ReadAllText(IO.Path.Combine(Raiz(), "db", "schema.sql"))
        Using c As New MySqlConnection(Cadena.Replace("Database=ADBD01;", ""))
            c.Open()
            Ejecutar(c, "DROP DATABASE IF EXISTS ADBD01")
            Ejecutar(c, "CREATE DATABASE ADBD01")
            c.ChangeDatabase("ADBD01")
            For Each sentencia In esquema.Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim s = String.Join(vbLf, sentencia.Split({vbLf}, StringSplitOptions.None).Where(Function(l) Not l.TrimStart().StartsWith("--")))
                If s.Trim() <> "" Then Ejecutar(c, s)
            Next
        End Using
    End Sub

    Private Sub Ejecutar(ByVal c As MySqlConnection, ByVal sql As String)
        Using cmd As New MySqlCommand(sql, c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Ejecuta SQL de la prueba (preparar datos); devuelve las filas afectadas.</summary>
    Public Function Exec(ByVal sql As String, ParamArray valores() As Object) As Integer
        Using c As New MySqlConnection(Cadena), cmd As New MySqlCommand(sql, c)
            c.Open()
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function Valor(ByVal sql As String, ParamArray valores() As Object) As Object
        Using c As New MySqlConnection(Cadena), cmd As New MySqlCommand(sql, c)
            c.Open()
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function Tabla(ByVal sql As String, ParamArray valores() As Object) As DataTable
        Using c As New MySqlConnection(Cadena), da As New MySqlDataAdapter(sql, c)
            For i = 0 To valores.Length - 1
                da.SelectCommand.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Dim t As New DataTable
            da.Fill(t)
            Return t
        End Using
    End Function

    Public Function Raiz() As String
        Dim d = New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not IO.File.Exists(IO.Path.Combine(d.FullName, "db", "schema.sql"))
            d = d.Parent
        End While
        Return d.FullName
    End Function

    ''' <summary>
    ''' Arranca el programa como su Main (la ventana MDIFra y su Load): cierra el Acerca de y
    ''' rellena frmFraConfig con los datos dados y pulsa Abrir Conexion.
    ''' </summary>
    Public Sub Arrancar(Optional ByVal usuario As String = "mdifra", Optional ByVal reiniciar As Boolean = True)
        If reiniciar Then Reset()
        Ui.AlAbrir(Of frmFraAcercade)(Sub(f) f.Close())
        Ui.AlAbrir(Of frmFraConfig)(Sub(f)
                                        f.txtCodigo.Text = Codigo
                                        f.txtBaseDatos.Text = "BD01"
                                        f.txtUsuario.Text = usuario
                                        f.txtContraseña.Text = "cd1234"
                                        f.btnAceptar.PerformClick()
                                        If Not f.IsDisposed AndAlso f.Visible Then f.btnCancelar.PerformClick()
                                    End Sub)
        Ui.Run(Sub()
                   Dim m = Global.MDIFra.My.MyProject.Forms.MDIFra
                   m.Show()
               End Sub)
    End Sub

    ''' <summary>Cierra todas las ventanas del programa y la conexion, como antes de otra prueba.</summary>
    Public Sub Cerrar()
        Ui.Run(Sub()
                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                       If f.GetType().Assembly Is GetType(modSyroRex).Assembly Then f.Dispose()
                   Next
                   ' Tambien las instancias por defecto ya cerradas (ShowDialog no las libera)
                   Dim formularios = Global.MDIFra.My.MyProject.Forms
                   For Each campo In formularios.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
                       Dim f = TryCast(campo.GetValue(formularios), Form)
                       If f IsNot Nothing Then
                           f.Dispose()
                           campo.SetValue(formularios, Nothing)
                       End If
                   Next
                   If myConn IsNot Nothing Then myConn.Close()
                   myConn = Nothing
               End Sub)
        Ui.Mensajes.Clear()
        Ui.Respuestas.Clear()
    End Sub
End Module

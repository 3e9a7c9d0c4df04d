Imports MySql.Data.MySqlClient
Public Class frmFraConfig
    ''' <summary>
    ''' Connection settings are built here field by field in btnAceptar_Click, and the object lives
    ''' as long as the form. A database or password whose prefix is not recognised therefore keeps
    ''' whatever value an earlier click set, or stays empty.
    ''' </summary>
    Private strCon As New MySqlConnectionStringBuilder
    ''' <summary>
    ''' The shared connection myConn decides which menus are left on. With no open connection, every
    ''' data menu of MDIFra is turned off and only the tools menu stays on, so the user can come
    ''' back to this form.
    ''' </summary>
    Private Sub frmFraConfig_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' ****************************************************** 
        ' * Cerrar la Base de datos antes de salir del programa 
        ' ****************************************************** 
        If IsNothing(myConn) Then
            MDIFra.mnuFichas.Enabled = False
            MDIFra.mnuListados.Enabled = False
            MDIFra.mnuFact.Enabled = False
            MDIFra.mnuInformes.Enabled = False
            MDIFra.mnuDocumentos.Enabled = False
            MDIFra.mnuHerramientas.Enabled = True
        End If
    End Sub
    Private Sub frmFraConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strContraseña As String
        Dim objFileReader As System.IO.BinaryReader
        Dim objFileStream As System.IO.FileStream

        Try
            ' The file holds four length-prefixed strings, written by btnGuardar_Click in this
            ' order: code, database, user and password. No config file means the text boxes stay
            ' blank.
            If My.Computer.FileSystem.FileExists(strArchivoConfigW) Then
                objFileStream = New System.IO.FileStream(strArchivoConfigW, IO.FileMode.Open)
                objFileReader = New System.IO.BinaryReader(objFileStream)
                ' If a read fails part way, the fields already filled are kept and the error is
                ' swallowed.
                Try
                    txtCodigo.Text = objFileReader.ReadString
                    txtBaseDatos.Text = objFileReader.ReadString()
                    txtUsuario.Text = objFileReader.ReadString
                    strContraseña = objFileReader.ReadString
                    ' "XXXX" is what btnGuardar_Click writes when the password is not saved, so it
                    ' must never be shown as a real password.
                    If strContraseña <> "XXXX" Then
                        txtContraseña.Text = strContraseña
                    End If
                Catch ex As Exception
                End Try
                objFileReader.Close()
                objFileStream.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click

        Dim Codigo As String
        Dim strServer As String
        Dim strPort As String
        Dim strRemoto As String
        ' ************************** 
        ' * Realizar las Validaciones 
        ' ************************** 
        If txtCodigo.Text.Length <> 36 Then
            MsgBox("Error : El Codigo introducido no es valido")
            txtCodigo.Focus()
            Exit Sub
        End If
        If txtUsuario.Text.Length = 0 Then
            MsgBox("Error : Introduzca el Nombre de Usuario.")
            txtUsuario.Focus()
            Exit Sub
        End If
        If txtContraseña.Text.Length = 0 Then
            MsgBox("Error : Introduzca la Contraseña")
            txtContraseña.Focus()
            Exit Sub
        End If

        ' ********************************* 
        ' * Construir el MySqlConnectionStringBuilder 
        ' ********************************* 

        Codigo = txtCodigo.Text

        ' The four address parts are read from length digits at indices 2, 9, 16 and 23, seven
        ' characters apart, and joined with dots. The port comes from index 30.
        strServer = SubCodigo(Codigo, 2)
        strRemoto = strServer & "."

        strServer = SubCodigo(Codigo, 9)
        strRemoto = strRemoto & strServer & "."

        strServer = SubCodigo(Codigo, 16)
        strRemoto = strRemoto & strServer & "."

        strServer = SubCodigo(Codigo, 23)
        strRemoto = strRemoto & strServer

        strServer = SubCodigo(Codigo, 30)
        strPort = strServer

        ' ************* 
        ' * Database 
        ' ************* 
        Codigo = txtBaseDatos.Text.Substring(0, 2)
        Select Case Codigo
            Case "BD"
                strCon.Database = "AD" & txtBaseDatos.Text
            Case "BP"
                strCon.Database = "AP" & txtBaseDatos.Text
        End Select

        ' ********************************* 
        ' * Cargamos password 
        ' ********************************* 
        Codigo = txtContraseña.Text.Substring(0, 2)
        Select Case Codigo
            Case "cd"
                strCon.Password = "ad" & txtContraseña.Text
            Case "cp"
                strCon.Password = "ap" & txtContraseña.Text
        End Select

        strCon.Server = strRemoto
        ' CUInt throws on an empty or non-numeric port, for example when the length digit at index
        ' 30 is zero. This line is outside the Try, so that exception is not caught here.
        strCon.Port = CUInt(strPort)
        strCon.UserID = txtUsuario.Text

        ' ************************************* 
        ' * Asignamos el ConnectionString a la conexion 
        ' ************************************* 
        If Not IsNothing(myConn) Then myConn.Close()
        myConn = Nothing
        myConn = New MySqlConnection
        myConn.ConnectionString = strCon.ConnectionString
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The menus are turned on only after Open succeeds. On failure the Catch undoes them
            ' to the same state as FormClosing uses, and clears myConn so FormClosing sees no
            ' connection.
            myConn.Open()
            MDIFra.mnuFichas.Enabled = True
            MDIFra.mnuListados.Enabled = True
            MDIFra.mnuFact.Enabled = True
            MDIFra.mnuInformes.Enabled = True
            MDIFra.mnuDocumentos.Enabled = True
            MDIFra.mnuHerramientas.Enabled = True
            Me.Cursor = Cursors.Default
            If myConn.State = ConnectionState.Open Then
                MsgBox("La conexion esta abierta a la Base de Datos : " & txtBaseDatos.Text)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Error : No se ha podido abrir la conexión")
            MDIFra.mnuFichas.Enabled = False
            MDIFra.mnuListados.Enabled = False
            MDIFra.mnuFact.Enabled = False
            MDIFra.mnuInformes.Enabled = False
            MDIFra.mnuDocumentos.Enabled = False
            MDIFra.mnuHerramientas.Enabled = True
            myConn = Nothing
            Exit Sub
        End Try

        Me.Cursor = Cursors.WaitCursor
        ' The period table below is filled after AbrirBaseDatos, using whatever AñoEjer holds at
        ' that point.
        AbrirBaseDatos()

        ' Entrefechas layout: indices 0-3 are the quarters, 4-15 are January to December, and 16
        ' is the whole year. Each entry's dates are dd/MM/yyyy strings for AñoEjer.
        Entrefechas(0).Nombre = "1 Trimestre"
        Entrefechas(0).IFecha = "01/01/" & AñoEjer.ToString
        Entrefechas(0).FFecha = "31/03/" & AñoEjer.ToString

        Entrefechas(1).Nombre = "2 Trimestre"
        Entrefechas(1).IFecha = "01/04/" & AñoEjer.ToString
        Entrefechas(1).FFecha = "30/06/" & AñoEjer.ToString

        Entrefechas(2).Nombre = "3 Trimestre"
        Entrefechas(2).IFecha = "01/07/" & AñoEjer.ToString
        Entrefechas(2).FFecha = "30/09/" & AñoEjer.ToString

        Entrefechas(3).Nombre = "4 Trimestre"
        Entrefechas(3).IFecha = "01/10/" & AñoEjer.ToString
        Entrefechas(3).FFecha = "31/12/" & AñoEjer.ToString

        Entrefechas(4).Nombre = "Enero"
        Entrefechas(4).IFecha = "01/01/" & AñoEjer.ToString
        Entrefechas(4).FFecha = "31/01/" & AñoEjer.ToString

        Entrefechas(5).Nombre = "Febrero"
        Entrefechas(5).IFecha = "01/02/" & AñoEjer.ToString
        ' The end of February follows the leap-year rule: AñoEjer 2024 gives "29/02/2024", and
        ' 2023 gives "28/02/2023".
        If Date.IsLeapYear(AñoEjer) Then
            Entrefechas(5).FFecha = "29/02/" & AñoEjer.ToString
        Else
            Entrefechas(5).FFecha = "28/02/" & AñoEjer.ToString
        End If

        Entrefechas(6).Nombre = "Marzo"
        Entrefechas(6).IFecha = "01/03/" & AñoEjer.ToString
        Entrefechas(6).FFecha = "31/03/" & AñoEjer.ToString

        Entrefechas(7).Nombre = "Abril"
        Entrefechas(7).IFecha = "01/04/" & AñoEjer.ToString
        Entrefechas(7).FFecha = "30/04/" & AñoEjer.ToString

        Entrefechas(8).Nombre = "Mayo"
        Entrefechas(8).IFecha = "01/05/" & AñoEjer.ToString
        Entrefechas(8).FFecha = "31/05/" & AñoEjer.ToString

        Entrefechas(9).Nombre = "Junio"
        Entrefechas(9).IFecha = "01/06/" & AñoEjer.ToString
        Entrefechas(9).FFecha = "30/06/" & AñoEjer.ToString

        Entrefechas(10).Nombre = "Julio"
        Entrefechas(10).IFecha = "01/07/" & AñoEjer.ToString
        Entrefechas(10).FFecha = "31/07/" & AñoEjer.ToString

        Entrefechas(11).Nombre = "Agosto"
        Entrefechas(11).IFecha = "01/08/" & AñoEjer.ToString
        Entrefechas(11).FFecha = "31/08/" & AñoEjer.ToString

        Entrefechas(12).Nombre = "Septiembre"
        Entrefechas(12).IFecha = "01/09/" & AñoEjer.ToString
        Entrefechas(12).FFecha = "30/09/" & AñoEjer.ToString

        Entrefechas(13).Nombre = "Octubre"
        Entrefechas(13).IFecha = "01/10/" & AñoEjer.ToString
        Entrefechas(13).FFecha = "31/10/" & AñoEjer.ToString

        Entrefechas(14).Nombre = "Noviembre"
        Entrefechas(14).IFecha = "01/11/" & AñoEjer.ToString
        Entrefechas(14).FFecha = "30/11/" & AñoEjer.ToString

        Entrefechas(15).Nombre = "Diciembre"
        Entrefechas(15).IFecha = "01/12/" & AñoEjer.ToString
        Entrefechas(15).FFecha = "31/12/" & AñoEjer.ToString

        Entrefechas(16).Nombre = "Año"
        Entrefechas(16).IFecha = "01/01/" & AñoEjer.ToString
        Entrefechas(16).FFecha = "31/12/" & AñoEjer.ToString

        ' The main window title shows the typed database name, regEmp.Cuenta and the year.
        MDIFra.Text = "RAGFRAW - Facturas. - " &
            "(" & txtBaseDatos.Text & ")" & "   " & regEmp.Cuenta & " - " & AñoEjer.ToString
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    Private Sub btnGuardar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardar.Click

        ' FileMode.Create empties any existing file before the four strings are written again. The
        ' write order must stay in step with the reads in frmFraConfig_Load.
        Dim objFileStream As New System.IO.FileStream(strArchivoConfigW, IO.FileMode.Create)
        Dim objFileWriter As New System.IO.BinaryWriter(objFileStream)
        Dim dblInicio, dblActual As Double
        Try
            objFileWriter.Write(txtCodigo.Text)
            objFileWriter.Write(txtBaseDatos.Text)
            objFileWriter.Write(txtUsuario.Text)
            ' Unless the box is ticked and the password is not blank, the placeholder "XXXX" is
            ' stored instead of the password.
            If chkGuardarContraseña.CheckState = CheckState.Checked Then
                If txtContraseña.Text.Trim = "" Then
                    objFileWriter.Write("XXXX")
                Else
                    objFileWriter.Write(txtContraseña.Text)
                End If
            Else
                objFileWriter.Write("XXXX")
            End If
        Catch ex As Exception
        End Try
        objFileWriter.Close()
        objFileStream.Close()

        frmFraMensaje.lblMensaje.Text = "Datos Guardados"
        frmFraMensaje.Show()
        ' Timer is seconds since midnight, and Int drops the fraction, so the loop ends at the
        ' next whole second. Starting at 100.7 it exits at 101.0, showing the message for 0.3 s.
        ' The loop busy-waits on the UI thread.
        dblInicio = Int(DateAndTime.Timer)
        Do
            dblActual = DateAndTime.Timer
        Loop Until dblActual - dblInicio >= 1

        frmFraMensaje.Close()
    End Sub
    ''' <summary>
    ''' Reads one field from the code. The digit at Pos gives the length Num, and the value ends at
    ''' index Pos+4. For example, Codigo(2)="3" gives a start of 2+(5-3)=4 and returns characters
    ''' 4-6.
    ''' </summary>
    Private Function SubCodigo(ByVal Codigo As String, ByVal Pos As Integer) As String
        SubCodigo = ""
        ' Val of a non-digit character gives 0, which makes Substring return an empty string.
        Dim Num As Integer = Val(Codigo.Chars(Pos))
        Pos = Pos + (5 - Num)
        SubCodigo = Codigo.Substring(Pos, Num)
    End Function

End Class

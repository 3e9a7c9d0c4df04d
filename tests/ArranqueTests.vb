''' <summary>Arranque y conexion: MDIFra abre el Acerca de y frmFraConfig, y la conexion desbloquea los menus.</summary>
<Collection("Programa")>
Public Class ArranqueTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Cerrar()
    End Sub

    <Fact>
    Public Sub ConDatosBuenosConectaCreaLaEmpresaYDesbloqueaLosMenus()
        ' This call uses the default user "mdifra" with reiniciar True, so the database is rebuilt
        ' and frmFraConfig is filled with valid data.
        Db.Arrancar()
        Dim m = Ui.Run(Function() Global.MDIFra.My.MyProject.Forms.MDIFra)
        ' Ui.Mensajes holds the messages shown, so the connection notice can be checked here.
        Assert.Contains("La conexion esta abierta a la Base de Datos : BD01", Ui.Mensajes)
        Assert.True(Ui.Run(Function() m.mnuFichas.Enabled AndAlso m.mnuListados.Enabled AndAlso m.mnuFact.Enabled AndAlso m.mnuInformes.Enabled AndAlso m.mnuDocumentos.Enabled))
        Assert.Equal("Empresa Ejemplo", CStr(Db.Valor("SELECT Nombre FROM Empresa")))
        Assert.StartsWith("RAGFRAW - Facturas. - (BD01)   Empresa Ejemplo", Ui.Run(Function() m.Text))
    End Sub

    <Fact>
    Public Sub SinUsuarioNoConectaYLosMenusSiguenBloqueados()
        ' An empty user leaves the connection unopened. Db.Arrancar then presses Cancelar on
        ' frmFraConfig if the form is still open.
        Db.Arrancar(usuario:="")
        Dim m = Ui.Run(Function() Global.MDIFra.My.MyProject.Forms.MDIFra)
        Assert.Contains("Error : Introduzca el Nombre de Usuario.", Ui.Mensajes)
        Assert.False(Ui.Run(Function() m.mnuFichas.Enabled OrElse m.mnuFact.Enabled))
        ' myConn stays Nothing because no connection was made.
        Assert.Null(myConn)
    End Sub
End Class

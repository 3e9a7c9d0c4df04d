' Main MDI frame of the program and the hub of its menus. Load maximizes and shows the window,
' runs the about box modally, puts the VAT-regime numbers and the default regime into module
' variables, builds the two configuration-file paths beside the executable, disables mnuFichas,
' mnuListados, mnuFact, mnuInformes and mnuDocumentos while leaving Herramientas on, takes the
' working year from the clock and finally opens the configuration dialog modally. Menu handlers
' open other forms: record cards, campaigns and tools as modal dialogs, billing and report windows
' as MDI children of this frame, and listings and blank documents through the shared print form
' after setting its PrintDoc text.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data

Public Class MDIFra

#Region "Declaraciones"
    'Definición del adaptador de datos
    Dim GalleRexDataSet As DataSet
    Dim GalleRexDataAdapter As OleDbDataAdapter
    Dim strSQL As String
    'Definición del objeto OleDbCommand
    Dim ClientesCommand As OleDbCommand
    Dim printDoc As String
    Dim mregAlb As datAlb
    Dim mregFP As datFP
    Dim mregCli As datCli
    Dim drow As DataRow
    Dim maxLineaAlb As Integer
#End Region


    ''' <summary>
    ''' Order matters here: Show makes the frame visible before the modal about box opens, so that
    ''' box appears over the maximized window, and the configuration dialog is opened only after the
    ''' regime numbers, paths, menu states and working year below are already in place.
    ''' </summary>
    Private Sub MDIFra_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Left = 0
        Me.Top = 0
        WindowState = FormWindowState.Maximized
        Me.Show()

        frmFraAcercade.ShowDialog()

        ' Inicialización de variables de regIva

        regRIvaNormal = 1
        ' These are RIva_Id values: FacturarAlbaran and QuitFacturarAlbaran add the surcharge only
        ' when an invoice's RIva_Id is the literal 2, so regRIvaREquiv has to stay 2 to agree with
        ' them.
        regRIvaREquiv = 2
        regRIvaExento = 3

        ' The default regime starts as id 1 named Normal, the same number as regRIvaNormal;
        ' AbrirBaseDatos leaves regRIvadef alone.
        regRIvadef.RIva_Id = 1
        regRIvadef.Nombre = "Normal"

        'Abrir el Archivo de Directorio de la Aplicacion y buscar el archivo de Configuracion
        strDirectorio = Application.StartupPath
        ' Only full paths are stored here and nothing is read or checked, so Config.dat and
        ' ConfigW.dat are located in the folder the executable started from, whatever the current
        ' directory is.
        strArchivoConfig = My.Computer.FileSystem.CombinePath(strDirectorio, "Config.dat")
        strArchivoConfigW = My.Computer.FileSystem.CombinePath(strDirectorio, "ConfigW.dat")

        'Inhibir todas las opciones del Menú Principal
        mnuFichas.Enabled = False
        ' With these off, Herramientas, which holds the configuration and file-initialisation
        ' windows, is the one menu this method explicitly leaves enabled; nothing in this class
        ' turns the others back on.
        mnuListados.Enabled = False
        mnuFact.Enabled = False
        mnuInformes.Enabled = False
        mnuDocumentos.Enabled = False
        mnuHerramientas.Enabled = True

        'Fecha del Ejercicio
        AñoEjer = Now.Year
        ' Both values come from the system clock; AbrirBaseDatos later replaces AñoEjer with the
        ' stored YearConta and rebuilds dateEjer with today's month and day in that year.
        dateEjer = Today

        ' ShowDialog blocks, so Load does not finish until the configuration dialog is closed.
        frmFraConfig.ShowDialog()

    End Sub

#Region "Sección Fichas"

    ''' <summary>
    ''' Record-card windows open modally with ShowDialog, so the frame stays blocked until each one
    ''' closes.
    ''' </summary>
    Private Sub mnuFichaEmpresas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichaEmpresas.Click
        frmFraFichaEmpresa.ShowDialog()
    End Sub

    Private Sub mnuFichasClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasClientes.Click
        frmFraFichaClientes.ShowDialog()
    End Sub

    Private Sub mnuFichasProductos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasProductos.Click
        frmFraFichaProductos.ShowDialog()
    End Sub

    Private Sub mnuFichasFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasFP.Click
        frmFraFichaFP.ShowDialog()
    End Sub

    Private Sub mnuFichasIVA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasIVA.Click
        frmFraFichaIVA.ShowDialog()
    End Sub

    Private Sub mnuFichasFamilias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasFamilias.Click
        frmFraFichaFam.ShowDialog()
    End Sub

    Private Sub mnuFichasCoIngresos_Click(sender As Object, e As EventArgs) Handles mnuFichasCoIngresos.Click
        frmFraFichaCoIng.ShowDialog()
    End Sub

#End Region

#Region "Sección Listados"

    ''' <summary>
    ''' The listing and document handlers differ only in the PrintDoc text, which is set before Show
    ''' on the shared default instance of the print form; the text is the only value these handlers
    ''' pass, so its spelling must match what the print form expects.
    ''' </summary>
    Private Sub mnuListadosClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientes.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Clientes"
        frmFraImpresos.Show()
    End Sub

    ''' <summary>
    ''' The Alf variants differ from their plain counterparts only in this text; Show is non-modal,
    ''' so the frame stays usable while the print form is open.
    ''' </summary>
    Private Sub mnuListadosClientesAlf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientesAlf.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Clientes Alf"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosClientesAgenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientesAgenda.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Clientes Agenda"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosClientesAgendaAlf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientesAgendaAlf.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Clientes Agenda Alf"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosProductos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosProductos.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Productos"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosProductosAlf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosProductosAlf.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Productos Alf"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosFP.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "FP"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosIva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosIva.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Iva"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosFamilias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosFamilias.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Familias"
        frmFraImpresos.Show()
    End Sub

#End Region

#Region "Sección Facturación"

    Private Sub mnuFactAlbaranes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactAlbaranes.Click
        ' MdiParent is set before Show so the window opens inside this frame; the default instance
        ' is reused, so a second click brings back the same window instead of a second copy as
        ' long as it has not been closed.
        frmFraAlbaran.MdiParent = Me
        frmFraAlbaran.Show()
    End Sub


    Private Sub mnuFactFacturas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactFacturas.Click
        frmFraFactura.MdiParent = Me
        frmFraFactura.Show()
    End Sub

    Private Sub mnuFactFacturarAlbaranes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactFacturarAlbaranes.Click
        frmFraFacturarAlbaranes.MdiParent = Me
        frmFraFacturarAlbaranes.Show()
    End Sub

    Private Sub mnuFactCampañas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactCampañas.Click
        ' Campañas is the one billing window opened modally rather than as an MDI child.
        frmFraCampañas.ShowDialog()
    End Sub

    Private Sub mnuFactRecibos_Click(sender As Object, e As EventArgs) Handles mnuFactRecibos.Click
        frmFraRecibos.MdiParent = Me
        frmFraRecibos.Show()
    End Sub

    Private Sub mnuFactRemesas_Click(sender As Object, e As EventArgs) Handles mnuFactRemesas.Click
        frmFraRemesas.MdiParent = Me
        frmFraRemesas.Show()
    End Sub

#End Region

#Region "Sección Informes"

    Private Sub mnuInfInformes_Click(sender As Object, e As EventArgs) Handles mnuInfInformes.Click
        frmFraInformes.MdiParent = Me
        frmFraInformes.Show()
    End Sub

    Private Sub mnuInfEmiAlb_Click(sender As Object, e As EventArgs) Handles mnuInfEmiAlb.Click
        frmFraEmiAlb.MdiParent = Me
        frmFraEmiAlb.Show()
    End Sub

    Private Sub mnuInfEmiFras_Click(sender As Object, e As EventArgs) Handles mnuInfEmiFras.Click
        frmFraEmiFras.MdiParent = Me
        frmFraEmiFras.Show()
    End Sub

#End Region

#Region "Sección Documentos"

    ''' <summary>
    ''' Blank documents go through the same print form as the listings; only the PrintDoc text
    ''' changes.
    ''' </summary>
    Private Sub mnuDocResguardoDeposito_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocResguardoDeposito.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Resguardo de Deposito"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocOR.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Orden de Reparacion"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocPresupuesto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocPresupuesto.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Presupuesto Blanco"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocAlbaran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocAlbaran.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Albaran Blanco"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocFactura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocFactura.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Factura Blanca"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocMandatoSEPACORE_Click(sender As Object, e As EventArgs) Handles mnuDocMandatoSEPACORE.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Mandato SEPA CORE"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocMandatoSEPAB2B_Click(sender As Object, e As EventArgs) Handles mnuDocMandatoSEPAB2B.Click
        'Set the Type of Document whether Clientes,...
        frmFraImpresos.PrintDoc = "Mandato SEPA B2B"
        frmFraImpresos.Show()
    End Sub

#End Region

#Region "Sección Herramientas"
    Private Sub mnuHerrConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHerrConfig.Click
        ' Configuration can be reopened here at any time; Herramientas is the menu Load leaves
        ' enabled.
        frmFraConfig.ShowDialog()
    End Sub
    Private Sub mnuHerrIniFicheros_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHerrIniFicheros.Click
        frmFraIniFicheros.ShowDialog()
    End Sub
#End Region

#Region "Sección Salir"

    Private Sub mnuSalirAcercaDe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirAcercaDe.Click
        frmFraAcercade.ShowDialog()
    End Sub

    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        ' Closing the frame ends the Application.Run started in Main, so this quits the program.
        Me.Close()
    End Sub

#End Region

End Class

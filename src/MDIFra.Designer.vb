<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MDIFra
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIFra))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFichas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFichaEmpresas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFichasClientes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFichasProductos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFichasFP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFichasIVA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFichasFamilias = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListados = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosClientes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosClientesAlf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosClientesAgenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosClientesAgendaAlf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosProductos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosProductosAlf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosFP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosIva = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListadosFamilias = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFactAlbaranes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFactFacturas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFactFacturarAlbaranes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFactCampañas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFactRecibos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFactRemesas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInformes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfInformes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfEmiAlb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfEmiFras = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocumentos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocResguardoDeposito = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocOR = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocPresupuesto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocAlbaran = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocFactura = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocMandatoSEPACORE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDocMandatoSEPAB2B = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHerramientas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHerrConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHerrIniFicheros = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalirAcercaDe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSalirSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.mnuFichasCoIngresos = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AllowMerge = False
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichas, Me.mnuListados, Me.mnuFact, Me.mnuInformes, Me.mnuDocumentos, Me.mnuHerramientas, Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(689, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFichas
        '
        Me.mnuFichas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichaEmpresas, Me.mnuFichasClientes, Me.mnuFichasProductos, Me.mnuFichasFP, Me.mnuFichasIVA, Me.mnuFichasFamilias, Me.mnuFichasCoIngresos})
        Me.mnuFichas.Name = "mnuFichas"
        Me.mnuFichas.Size = New System.Drawing.Size(52, 20)
        Me.mnuFichas.Text = "Fichas"
        '
        'mnuFichaEmpresas
        '
        Me.mnuFichaEmpresas.Name = "mnuFichaEmpresas"
        Me.mnuFichaEmpresas.Size = New System.Drawing.Size(180, 22)
        Me.mnuFichaEmpresas.Text = "Empresa"
        '
        'mnuFichasClientes
        '
        Me.mnuFichasClientes.Name = "mnuFichasClientes"
        Me.mnuFichasClientes.Size = New System.Drawing.Size(180, 22)
        Me.mnuFichasClientes.Text = "Clientes"
        '
        'mnuFichasProductos
        '
        Me.mnuFichasProductos.Name = "mnuFichasProductos"
        Me.mnuFichasProductos.Size = New System.Drawing.Size(180, 22)
        Me.mnuFichasProductos.Text = "Productos"
        '
        'mnuFichasFP
        '
        Me.mnuFichasFP.Name = "mnuFichasFP"
        Me.mnuFichasFP.Size = New System.Drawing.Size(180, 22)
        Me.mnuFichasFP.Text = "Formas de Pago"
        '
        'mnuFichasIVA
        '
        Me.mnuFichasIVA.Name = "mnuFichasIVA"
        Me.mnuFichasIVA.Size = New System.Drawing.Size(180, 22)
        Me.mnuFichasIVA.Text = "Tipos de Iva"
        '
        'mnuFichasFamilias
        '
        Me.mnuFichasFamilias.Name = "mnuFichasFamilias"
        Me.mnuFichasFamilias.Size = New System.Drawing.Size(180, 22)
        Me.mnuFichasFamilias.Text = "Familias"
        '
        'mnuListados
        '
        Me.mnuListados.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuListadosClientes, Me.mnuListadosClientesAlf, Me.mnuListadosClientesAgenda, Me.mnuListadosClientesAgendaAlf, Me.mnuListadosProductos, Me.mnuListadosProductosAlf, Me.mnuListadosFP, Me.mnuListadosIva, Me.mnuListadosFamilias})
        Me.mnuListados.Name = "mnuListados"
        Me.mnuListados.Size = New System.Drawing.Size(62, 20)
        Me.mnuListados.Text = "Listados"
        '
        'mnuListadosClientes
        '
        Me.mnuListadosClientes.Name = "mnuListadosClientes"
        Me.mnuListadosClientes.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosClientes.Text = "Clientes (Código)"
        '
        'mnuListadosClientesAlf
        '
        Me.mnuListadosClientesAlf.Name = "mnuListadosClientesAlf"
        Me.mnuListadosClientesAlf.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosClientesAlf.Text = "Clientes (Nombre)"
        '
        'mnuListadosClientesAgenda
        '
        Me.mnuListadosClientesAgenda.Name = "mnuListadosClientesAgenda"
        Me.mnuListadosClientesAgenda.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosClientesAgenda.Text = "Clientes Agenda (Código)"
        '
        'mnuListadosClientesAgendaAlf
        '
        Me.mnuListadosClientesAgendaAlf.Name = "mnuListadosClientesAgendaAlf"
        Me.mnuListadosClientesAgendaAlf.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosClientesAgendaAlf.Text = "Clientes Agenda (Nombre)"
        '
        'mnuListadosProductos
        '
        Me.mnuListadosProductos.Name = "mnuListadosProductos"
        Me.mnuListadosProductos.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosProductos.Text = "Productos (Código)"
        '
        'mnuListadosProductosAlf
        '
        Me.mnuListadosProductosAlf.Name = "mnuListadosProductosAlf"
        Me.mnuListadosProductosAlf.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosProductosAlf.Text = "Productos (Nombre)"
        '
        'mnuListadosFP
        '
        Me.mnuListadosFP.Name = "mnuListadosFP"
        Me.mnuListadosFP.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosFP.Text = "Formas de Pago"
        '
        'mnuListadosIva
        '
        Me.mnuListadosIva.Name = "mnuListadosIva"
        Me.mnuListadosIva.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosIva.Text = "Tipos de Iva"
        '
        'mnuListadosFamilias
        '
        Me.mnuListadosFamilias.Name = "mnuListadosFamilias"
        Me.mnuListadosFamilias.Size = New System.Drawing.Size(215, 22)
        Me.mnuListadosFamilias.Text = "Familias"
        '
        'mnuFact
        '
        Me.mnuFact.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFactAlbaranes, Me.mnuFactFacturas, Me.ToolStripSeparator4, Me.mnuFactFacturarAlbaranes, Me.ToolStripSeparator2, Me.mnuFactCampañas, Me.ToolStripSeparator3, Me.mnuFactRecibos, Me.mnuFactRemesas})
        Me.mnuFact.Name = "mnuFact"
        Me.mnuFact.Size = New System.Drawing.Size(81, 20)
        Me.mnuFact.Text = "Facturacion"
        '
        'mnuFactAlbaranes
        '
        Me.mnuFactAlbaranes.Name = "mnuFactAlbaranes"
        Me.mnuFactAlbaranes.Size = New System.Drawing.Size(172, 22)
        Me.mnuFactAlbaranes.Text = "Albaranes"
        '
        'mnuFactFacturas
        '
        Me.mnuFactFacturas.Name = "mnuFactFacturas"
        Me.mnuFactFacturas.Size = New System.Drawing.Size(172, 22)
        Me.mnuFactFacturas.Text = "Facturas"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(169, 6)
        '
        'mnuFactFacturarAlbaranes
        '
        Me.mnuFactFacturarAlbaranes.Name = "mnuFactFacturarAlbaranes"
        Me.mnuFactFacturarAlbaranes.Size = New System.Drawing.Size(172, 22)
        Me.mnuFactFacturarAlbaranes.Text = "Facturar Albaranes"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(169, 6)
        '
        'mnuFactCampañas
        '
        Me.mnuFactCampañas.Name = "mnuFactCampañas"
        Me.mnuFactCampañas.Size = New System.Drawing.Size(172, 22)
        Me.mnuFactCampañas.Text = "Campañas"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(169, 6)
        '
        'mnuFactRecibos
        '
        Me.mnuFactRecibos.Name = "mnuFactRecibos"
        Me.mnuFactRecibos.Size = New System.Drawing.Size(172, 22)
        Me.mnuFactRecibos.Text = "Recibos"
        '
        'mnuFactRemesas
        '
        Me.mnuFactRemesas.Name = "mnuFactRemesas"
        Me.mnuFactRemesas.Size = New System.Drawing.Size(172, 22)
        Me.mnuFactRemesas.Text = "Remesas"
        '
        'mnuInformes
        '
        Me.mnuInformes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInfInformes, Me.mnuInfEmiAlb, Me.mnuInfEmiFras})
        Me.mnuInformes.Name = "mnuInformes"
        Me.mnuInformes.Size = New System.Drawing.Size(66, 20)
        Me.mnuInformes.Text = "Informes"
        '
        'mnuInfInformes
        '
        Me.mnuInfInformes.Name = "mnuInfInformes"
        Me.mnuInfInformes.Size = New System.Drawing.Size(178, 22)
        Me.mnuInfInformes.Text = "Detalles de Facturas"
        '
        'mnuInfEmiAlb
        '
        Me.mnuInfEmiAlb.Name = "mnuInfEmiAlb"
        Me.mnuInfEmiAlb.Size = New System.Drawing.Size(178, 22)
        Me.mnuInfEmiAlb.Text = "Emitir Albaranes"
        '
        'mnuInfEmiFras
        '
        Me.mnuInfEmiFras.Name = "mnuInfEmiFras"
        Me.mnuInfEmiFras.Size = New System.Drawing.Size(178, 22)
        Me.mnuInfEmiFras.Text = "Emitir Facturas"
        '
        'mnuDocumentos
        '
        Me.mnuDocumentos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDocResguardoDeposito, Me.mnuDocOR, Me.mnuDocPresupuesto, Me.mnuDocAlbaran, Me.mnuDocFactura, Me.mnuDocMandatoSEPACORE, Me.mnuDocMandatoSEPAB2B})
        Me.mnuDocumentos.Name = "mnuDocumentos"
        Me.mnuDocumentos.Size = New System.Drawing.Size(87, 20)
        Me.mnuDocumentos.Text = "Documentos"
        '
        'mnuDocResguardoDeposito
        '
        Me.mnuDocResguardoDeposito.Name = "mnuDocResguardoDeposito"
        Me.mnuDocResguardoDeposito.Size = New System.Drawing.Size(196, 22)
        Me.mnuDocResguardoDeposito.Text = "Resguardo de Deposito"
        '
        'mnuDocOR
        '
        Me.mnuDocOR.Name = "mnuDocOR"
        Me.mnuDocOR.Size = New System.Drawing.Size(196, 22)
        Me.mnuDocOR.Text = "Orden de Reparación"
        '
        'mnuDocPresupuesto
        '
        Me.mnuDocPresupuesto.Name = "mnuDocPresupuesto"
        Me.mnuDocPresupuesto.Size = New System.Drawing.Size(196, 22)
        Me.mnuDocPresupuesto.Text = "Presupuesto"
        '
        'mnuDocAlbaran
        '
        Me.mnuDocAlbaran.Name = "mnuDocAlbaran"
        Me.mnuDocAlbaran.Size = New System.Drawing.Size(196, 22)
        Me.mnuDocAlbaran.Text = "Albaran"
        '
        'mnuDocFactura
        '
        Me.mnuDocFactura.Name = "mnuDocFactura"
        Me.mnuDocFactura.Size = New System.Drawing.Size(196, 22)
        Me.mnuDocFactura.Text = "Factura"
        '
        'mnuDocMandatoSEPACORE
        '
        Me.mnuDocMandatoSEPACORE.Name = "mnuDocMandatoSEPACORE"
        Me.mnuDocMandatoSEPACORE.Size = New System.Drawing.Size(196, 22)
        Me.mnuDocMandatoSEPACORE.Text = "Mandato SEPA CORE"
        '
        'mnuDocMandatoSEPAB2B
        '
        Me.mnuDocMandatoSEPAB2B.Name = "mnuDocMandatoSEPAB2B"
        Me.mnuDocMandatoSEPAB2B.Size = New System.Drawing.Size(196, 22)
        Me.mnuDocMandatoSEPAB2B.Text = "Mandato SEPA B2B"
        '
        'mnuHerramientas
        '
        Me.mnuHerramientas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHerrConfig, Me.mnuHerrIniFicheros})
        Me.mnuHerramientas.Name = "mnuHerramientas"
        Me.mnuHerramientas.Size = New System.Drawing.Size(90, 20)
        Me.mnuHerramientas.Text = "Herramientas"
        '
        'mnuHerrConfig
        '
        Me.mnuHerrConfig.Name = "mnuHerrConfig"
        Me.mnuHerrConfig.Size = New System.Drawing.Size(190, 22)
        Me.mnuHerrConfig.Text = "Configurar Aplicación"
        '
        'mnuHerrIniFicheros
        '
        Me.mnuHerrIniFicheros.Name = "mnuHerrIniFicheros"
        Me.mnuHerrIniFicheros.Size = New System.Drawing.Size(190, 22)
        Me.mnuHerrIniFicheros.Text = "Inicializar Ficheros"
        '
        'mnuSalir
        '
        Me.mnuSalir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalirAcercaDe, Me.ToolStripSeparator1, Me.mnuSalirSalir})
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(41, 20)
        Me.mnuSalir.Text = "Salir"
        '
        'mnuSalirAcercaDe
        '
        Me.mnuSalirAcercaDe.Name = "mnuSalirAcercaDe"
        Me.mnuSalirAcercaDe.Size = New System.Drawing.Size(126, 22)
        Me.mnuSalirAcercaDe.Text = "Acerca de"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(123, 6)
        '
        'mnuSalirSalir
        '
        Me.mnuSalirSalir.Name = "mnuSalirSalir"
        Me.mnuSalirSalir.Size = New System.Drawing.Size(126, 22)
        Me.mnuSalirSalir.Text = "Salir"
        '
        'PrintDocument1
        '
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDocument2
        '
        '
        'mnuFichasCoIngresos
        '
        Me.mnuFichasCoIngresos.Name = "mnuFichasCoIngresos"
        Me.mnuFichasCoIngresos.Size = New System.Drawing.Size(180, 22)
        Me.mnuFichasCoIngresos.Text = "Cuentas de Ingresos"
        '
        'MDIFra
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(689, 430)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MDIFra"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Facturas"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFichas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFichaEmpresas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFichasClientes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFichasProductos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalirAcercaDe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSalirSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFichasFP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFichasIVA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFichasFamilias As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFactAlbaranes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListadosClientes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListadosClientesAlf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListadosClientesAgenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListadosClientesAgendaAlf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListadosProductos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListadosProductosAlf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFactFacturas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents mnuListadosFP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListadosIva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFactCampañas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnuListadosFamilias As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFactRecibos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInformes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfInformes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFactFacturarAlbaranes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfEmiFras As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfEmiAlb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHerramientas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHerrConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocumentos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocOR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocPresupuesto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocAlbaran As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocFactura As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocResguardoDeposito As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHerrIniFicheros As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocMandatoSEPACORE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocMandatoSEPAB2B As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFactRemesas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFichasCoIngresos As ToolStripMenuItem
End Class

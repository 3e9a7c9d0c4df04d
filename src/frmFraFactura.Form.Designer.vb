Partial Class frmFraFactura
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuFichaAbrir = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevoD = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaGuardar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaEliminar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaImprimir = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblNumFra = New System.Windows.Forms.Label()
        Me.txtNumFra = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFechaFra = New System.Windows.Forms.TextBox()
        Me.btnFechaFra = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCliCodigo = New System.Windows.Forms.TextBox()
        Me.txtCliNombre = New System.Windows.Forms.TextBox()
        Me.txtCliNIF = New System.Windows.Forms.TextBox()
        Me.txtCliDireccion = New System.Windows.Forms.TextBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtObservCliente = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.dgvDetalles = New System.Windows.Forms.DataGridView()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.mnuDetAdd = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetIns = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDetBorrarFila = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetBorrarTodo = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetEliminarFila = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDetMovArriba = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetMovAbajo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDetListProd = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetListCampañas = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetProcCampañas = New System.Windows.Forms.ToolStripButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtFP = New System.Windows.Forms.TextBox()
        Me.btnListFP = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtBanco = New System.Windows.Forms.TextBox()
        Me.txtBIC = New System.Windows.Forms.TextBox()
        Me.txtIBAN = New System.Windows.Forms.TextBox()
        Me.chkVtos = New System.Windows.Forms.CheckBox()
        Me.dgvVtos = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtObservFacturaInt = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtObservFacturaImp = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.dgvAlbaranes = New System.Windows.Forms.DataGridView()
        Me.btnAñadirAlbaran = New System.Windows.Forms.Button()
        Me.btnQuitarAlbaran = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dgvIvas = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblBaseImponible = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblIva = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtRet = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblImpRet = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblTotalFra = New System.Windows.Forms.Label()
        Me.ToolTipbtnFechaFra = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListClientes = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListFP = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnAñadirAlbaran = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnQuitarAlbaran = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvVtos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.dgvAlbaranes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.dgvIvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichaAbrir, Me.mnuFichaNuevo, Me.mnuFichaNuevoD, Me.mnuFichaGuardar, Me.mnuFichaEliminar, Me.mnuFichaImprimir, Me.mnuFichaSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1234, 29)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'mnuFichaAbrir
        '
        Me.mnuFichaAbrir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAbrir.Image = My.Resources.Resources.abrirN_24t
        Me.mnuFichaAbrir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAbrir.Name = "mnuFichaAbrir"
        Me.mnuFichaAbrir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAbrir.Text = "Abrir"
        Me.mnuFichaAbrir.ToolTipText = "Abrir Factura. Listado de Facturas"
        '
        'mnuFichaNuevo
        '
        Me.mnuFichaNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevo.Image = My.Resources.Resources.nuevoN_24t
        Me.mnuFichaNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevo.Name = "mnuFichaNuevo"
        Me.mnuFichaNuevo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevo.Text = "Nuevo"
        Me.mnuFichaNuevo.ToolTipText = "Nueva Factura (Campos en blanco)"
        '
        'mnuFichaNuevoD
        '
        Me.mnuFichaNuevoD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevoD.Image = My.Resources.Resources.nuevoD_N_24t
        Me.mnuFichaNuevoD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevoD.Name = "mnuFichaNuevoD"
        Me.mnuFichaNuevoD.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevoD.Text = "Nuevo cDatos"
        Me.mnuFichaNuevoD.ToolTipText = "Nueva Factura (Deja los datos existentes)"
        '
        'mnuFichaGuardar
        '
        Me.mnuFichaGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaGuardar.Image = My.Resources.Resources.grabarN_24t
        Me.mnuFichaGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaGuardar.Name = "mnuFichaGuardar"
        Me.mnuFichaGuardar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaGuardar.Text = "Guardar"
        Me.mnuFichaGuardar.ToolTipText = "Guardar Factura"
        '
        'mnuFichaEliminar
        '
        Me.mnuFichaEliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaEliminar.Image = My.Resources.Resources.eliminarN_24t
        Me.mnuFichaEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaEliminar.Name = "mnuFichaEliminar"
        Me.mnuFichaEliminar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaEliminar.Text = "Eliminar"
        Me.mnuFichaEliminar.ToolTipText = "Eliminar Factura"
        '
        'mnuFichaImprimir
        '
        Me.mnuFichaImprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaImprimir.Image = My.Resources.Resources.Print_24t
        Me.mnuFichaImprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaImprimir.Name = "mnuFichaImprimir"
        Me.mnuFichaImprimir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaImprimir.Text = "Imprimir"
        Me.mnuFichaImprimir.ToolTipText = "Imprimir Factura"
        '
        'mnuFichaSalir
        '
        Me.mnuFichaSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaSalir.Image = My.Resources.Resources.salirN_24t
        Me.mnuFichaSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaSalir.Name = "mnuFichaSalir"
        Me.mnuFichaSalir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaSalir.Text = "Salir"
        Me.mnuFichaSalir.ToolTipText = "Salir"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblNumFra)
        Me.Panel1.Controls.Add(Me.txtNumFra)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtFechaFra)
        Me.Panel1.Controls.Add(Me.btnFechaFra)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtCliCodigo)
        Me.Panel1.Controls.Add(Me.txtCliNombre)
        Me.Panel1.Controls.Add(Me.txtCliNIF)
        Me.Panel1.Controls.Add(Me.txtCliDireccion)
        Me.Panel1.Controls.Add(Me.btnListClientes)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtObservCliente)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1234, 100)
        Me.Panel1.TabIndex = 1
        '
        'lblNumFra
        '
        Me.lblNumFra.AutoSize = True
        Me.lblNumFra.Location = New System.Drawing.Point(12, 14)
        Me.lblNumFra.Name = "lblNumFra"
        Me.lblNumFra.Size = New System.Drawing.Size(60, 13)
        Me.lblNumFra.TabIndex = 0
        Me.lblNumFra.Text = "Factura Nº"
        '
        'txtNumFra
        '
        Me.txtNumFra.Location = New System.Drawing.Point(85, 11)
        Me.txtNumFra.Name = "txtNumFra"
        Me.txtNumFra.Size = New System.Drawing.Size(70, 20)
        Me.txtNumFra.TabIndex = 1
        Me.txtNumFra.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(175, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Fecha"
        '
        'txtFechaFra
        '
        Me.txtFechaFra.Location = New System.Drawing.Point(220, 11)
        Me.txtFechaFra.Name = "txtFechaFra"
        Me.txtFechaFra.Size = New System.Drawing.Size(80, 20)
        Me.txtFechaFra.TabIndex = 3
        '
        'btnFechaFra
        '
        Me.btnFechaFra.Image = My.Resources.Resources.Aceptar_24t
        Me.btnFechaFra.Location = New System.Drawing.Point(305, 5)
        Me.btnFechaFra.Name = "btnFechaFra"
        Me.btnFechaFra.Size = New System.Drawing.Size(32, 32)
        Me.btnFechaFra.TabIndex = 4
        Me.btnFechaFra.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Cliente"
        '
        'txtCliCodigo
        '
        Me.txtCliCodigo.Location = New System.Drawing.Point(85, 47)
        Me.txtCliCodigo.Name = "txtCliCodigo"
        Me.txtCliCodigo.Size = New System.Drawing.Size(70, 20)
        Me.txtCliCodigo.TabIndex = 6
        '
        'txtCliNombre
        '
        Me.txtCliNombre.Location = New System.Drawing.Point(160, 47)
        Me.txtCliNombre.Name = "txtCliNombre"
        Me.txtCliNombre.Size = New System.Drawing.Size(290, 20)
        Me.txtCliNombre.TabIndex = 7
        '
        'txtCliNIF
        '
        Me.txtCliNIF.Location = New System.Drawing.Point(455, 47)
        Me.txtCliNIF.Name = "txtCliNIF"
        Me.txtCliNIF.Size = New System.Drawing.Size(80, 20)
        Me.txtCliNIF.TabIndex = 8
        '
        'txtCliDireccion
        '
        Me.txtCliDireccion.Location = New System.Drawing.Point(85, 72)
        Me.txtCliDireccion.Name = "txtCliDireccion"
        Me.txtCliDireccion.Size = New System.Drawing.Size(450, 20)
        Me.txtCliDireccion.TabIndex = 9
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(540, 41)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 10
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(600, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Observaciones Cliente"
        '
        'txtObservCliente
        '
        Me.txtObservCliente.Location = New System.Drawing.Point(600, 25)
        Me.txtObservCliente.Multiline = True
        Me.txtObservCliente.Name = "txtObservCliente"
        Me.txtObservCliente.Size = New System.Drawing.Size(500, 67)
        Me.txtObservCliente.TabIndex = 12
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 129)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1234, 414)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgvDetalles)
        Me.TabPage1.Controls.Add(Me.ToolStrip2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1226, 388)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Detalle"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'dgvDetalles
        '
        Me.dgvDetalles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDetalles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetalles.Location = New System.Drawing.Point(6, 6)
        Me.dgvDetalles.Name = "dgvDetalles"
        Me.dgvDetalles.Size = New System.Drawing.Size(1170, 376)
        Me.dgvDetalles.TabIndex = 0
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDetAdd, Me.mnuDetIns, Me.ToolStripSeparator1, Me.mnuDetBorrarFila, Me.mnuDetBorrarTodo, Me.mnuDetEliminarFila, Me.ToolStripSeparator2, Me.mnuDetMovArriba, Me.mnuDetMovAbajo, Me.ToolStripSeparator3, Me.mnuDetListProd, Me.mnuDetListCampañas, Me.mnuDetProcCampañas})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(1185, 6)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(29, 330)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.TabStop = True
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'mnuDetAdd
        '
        Me.mnuDetAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetAdd.Image = My.Resources.Resources.gAddt
        Me.mnuDetAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetAdd.Name = "mnuDetAdd"
        Me.mnuDetAdd.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetAdd.Text = "Añadir Fila"
        Me.mnuDetAdd.ToolTipText = "Añadir Fila al final"
        '
        'mnuDetIns
        '
        Me.mnuDetIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetIns.Image = My.Resources.Resources.gInst
        Me.mnuDetIns.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetIns.Name = "mnuDetIns"
        Me.mnuDetIns.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetIns.Text = "Insertar Fila"
        Me.mnuDetIns.ToolTipText = "Insertar Fila encima de la activa"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(27, 6)
        '
        'mnuDetBorrarFila
        '
        Me.mnuDetBorrarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarFila.Image = My.Resources.Resources.gRowCleart
        Me.mnuDetBorrarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarFila.Name = "mnuDetBorrarFila"
        Me.mnuDetBorrarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarFila.Text = "Borrar Fila"
        Me.mnuDetBorrarFila.ToolTipText = "Borrar los datos de la Fila activa"
        '
        'mnuDetBorrarTodo
        '
        Me.mnuDetBorrarTodo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarTodo.Image = My.Resources.Resources.gCleart
        Me.mnuDetBorrarTodo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarTodo.Name = "mnuDetBorrarTodo"
        Me.mnuDetBorrarTodo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarTodo.Text = "Borrar Todo"
        Me.mnuDetBorrarTodo.ToolTipText = "Borrar los datos de todas las Filas"
        '
        'mnuDetEliminarFila
        '
        Me.mnuDetEliminarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetEliminarFila.Image = My.Resources.Resources.gDeletet
        Me.mnuDetEliminarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetEliminarFila.Name = "mnuDetEliminarFila"
        Me.mnuDetEliminarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetEliminarFila.Text = "Eliminar Fila"
        Me.mnuDetEliminarFila.ToolTipText = "Eliminar la Fila activa"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(27, 6)
        '
        'mnuDetMovArriba
        '
        Me.mnuDetMovArriba.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovArriba.Image = My.Resources.Resources.gMovArribat
        Me.mnuDetMovArriba.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovArriba.Name = "mnuDetMovArriba"
        Me.mnuDetMovArriba.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovArriba.Text = "Mover Arriba"
        Me.mnuDetMovArriba.ToolTipText = "Mover la Fila activa Arriba"
        '
        'mnuDetMovAbajo
        '
        Me.mnuDetMovAbajo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovAbajo.Image = My.Resources.Resources.gMovAbajot
        Me.mnuDetMovAbajo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovAbajo.Name = "mnuDetMovAbajo"
        Me.mnuDetMovAbajo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovAbajo.Text = "Mover Abajo"
        Me.mnuDetMovAbajo.ToolTipText = "Mover la Fila activa Abajo"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(27, 6)
        '
        'mnuDetListProd
        '
        Me.mnuDetListProd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetListProd.Image = My.Resources.Resources.ListBox_24
        Me.mnuDetListProd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetListProd.Name = "mnuDetListProd"
        Me.mnuDetListProd.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetListProd.Text = "Listado Productos"
        Me.mnuDetListProd.ToolTipText = "Listado de Productos (en la columna % Iva: Tipos de Iva)"
        '
        'mnuDetListCampañas
        '
        Me.mnuDetListCampañas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetListCampañas.Image = My.Resources.Resources.Mast
        Me.mnuDetListCampañas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetListCampañas.Name = "mnuDetListCampañas"
        Me.mnuDetListCampañas.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetListCampañas.Text = "Listado de Campañas"
        Me.mnuDetListCampañas.ToolTipText = "Añadir una Campaña. Listado de Campañas"
        '
        'mnuDetProcCampañas
        '
        Me.mnuDetProcCampañas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetProcCampañas.Image = My.Resources.Resources.asterisco2
        Me.mnuDetProcCampañas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetProcCampañas.Name = "mnuDetProcCampañas"
        Me.mnuDetProcCampañas.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetProcCampañas.Text = "Añadir Campañas Activas"
        Me.mnuDetProcCampañas.ToolTipText = "Añadir Campañas Activas"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.txtFP)
        Me.TabPage2.Controls.Add(Me.btnListFP)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.txtBanco)
        Me.TabPage2.Controls.Add(Me.txtBIC)
        Me.TabPage2.Controls.Add(Me.txtIBAN)
        Me.TabPage2.Controls.Add(Me.chkVtos)
        Me.TabPage2.Controls.Add(Me.dgvVtos)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1226, 388)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Forma de Pago y Vencimientos"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Forma de Pago"
        '
        'txtFP
        '
        Me.txtFP.Location = New System.Drawing.Point(110, 14)
        Me.txtFP.Name = "txtFP"
        Me.txtFP.Size = New System.Drawing.Size(250, 20)
        Me.txtFP.TabIndex = 1
        '
        'btnListFP
        '
        Me.btnListFP.Image = My.Resources.Resources.ListBox_241
        Me.btnListFP.Location = New System.Drawing.Point(365, 8)
        Me.btnListFP.Name = "btnListFP"
        Me.btnListFP.Size = New System.Drawing.Size(32, 32)
        Me.btnListFP.TabIndex = 2
        Me.btnListFP.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 53)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "Banco / BIC / IBAN"
        '
        'txtBanco
        '
        Me.txtBanco.Location = New System.Drawing.Point(110, 50)
        Me.txtBanco.Name = "txtBanco"
        Me.txtBanco.Size = New System.Drawing.Size(150, 20)
        Me.txtBanco.TabIndex = 4
        '
        'txtBIC
        '
        Me.txtBIC.Location = New System.Drawing.Point(265, 50)
        Me.txtBIC.Name = "txtBIC"
        Me.txtBIC.Size = New System.Drawing.Size(95, 20)
        Me.txtBIC.TabIndex = 5
        '
        'txtIBAN
        '
        Me.txtIBAN.Location = New System.Drawing.Point(365, 50)
        Me.txtIBAN.Name = "txtIBAN"
        Me.txtIBAN.Size = New System.Drawing.Size(250, 20)
        Me.txtIBAN.TabIndex = 6
        '
        'chkVtos
        '
        Me.chkVtos.AutoSize = True
        Me.chkVtos.Location = New System.Drawing.Point(15, 88)
        Me.chkVtos.Name = "chkVtos"
        Me.chkVtos.Size = New System.Drawing.Size(137, 17)
        Me.chkVtos.TabIndex = 7
        Me.chkVtos.Text = "Calcular Vencimientos"
        Me.chkVtos.UseVisualStyleBackColor = True
        '
        'dgvVtos
        '
        Me.dgvVtos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvVtos.Location = New System.Drawing.Point(15, 115)
        Me.dgvVtos.Name = "dgvVtos"
        Me.dgvVtos.Size = New System.Drawing.Size(320, 250)
        Me.dgvVtos.TabIndex = 8
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.txtObservFacturaInt)
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.txtObservFacturaImp)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1226, 388)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Observaciones"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(122, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Observaciones Internas"
        '
        'txtObservFacturaInt
        '
        Me.txtObservFacturaInt.Location = New System.Drawing.Point(15, 30)
        Me.txtObservFacturaInt.Multiline = True
        Me.txtObservFacturaInt.Name = "txtObservFacturaInt"
        Me.txtObservFacturaInt.Size = New System.Drawing.Size(600, 90)
        Me.txtObservFacturaInt.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 135)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(193, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Observaciones Impresas en la Factura"
        '
        'txtObservFacturaImp
        '
        Me.txtObservFacturaImp.Location = New System.Drawing.Point(15, 153)
        Me.txtObservFacturaImp.Multiline = True
        Me.txtObservFacturaImp.Name = "txtObservFacturaImp"
        Me.txtObservFacturaImp.Size = New System.Drawing.Size(600, 90)
        Me.txtObservFacturaImp.TabIndex = 3
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.dgvAlbaranes)
        Me.TabPage4.Controls.Add(Me.btnAñadirAlbaran)
        Me.TabPage4.Controls.Add(Me.btnQuitarAlbaran)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1226, 388)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Albaranes"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'dgvAlbaranes
        '
        Me.dgvAlbaranes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAlbaranes.Location = New System.Drawing.Point(15, 12)
        Me.dgvAlbaranes.Name = "dgvAlbaranes"
        Me.dgvAlbaranes.Size = New System.Drawing.Size(420, 350)
        Me.dgvAlbaranes.TabIndex = 0
        '
        'btnAñadirAlbaran
        '
        Me.btnAñadirAlbaran.Image = My.Resources.Resources.Albaran_Añadir
        Me.btnAñadirAlbaran.Location = New System.Drawing.Point(445, 12)
        Me.btnAñadirAlbaran.Name = "btnAñadirAlbaran"
        Me.btnAñadirAlbaran.Size = New System.Drawing.Size(32, 32)
        Me.btnAñadirAlbaran.TabIndex = 1
        Me.btnAñadirAlbaran.UseVisualStyleBackColor = True
        '
        'btnQuitarAlbaran
        '
        Me.btnQuitarAlbaran.Image = My.Resources.Resources.Albaran_Quitar
        Me.btnQuitarAlbaran.Location = New System.Drawing.Point(445, 50)
        Me.btnQuitarAlbaran.Name = "btnQuitarAlbaran"
        Me.btnQuitarAlbaran.Size = New System.Drawing.Size(32, 32)
        Me.btnQuitarAlbaran.TabIndex = 2
        Me.btnQuitarAlbaran.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.dgvIvas)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.lblBaseImponible)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.lblIva)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.txtRet)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.lblImpRet)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.lblTotalFra)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 543)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1234, 140)
        Me.Panel2.TabIndex = 3
        '
        'dgvIvas
        '
        Me.dgvIvas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvIvas.Location = New System.Drawing.Point(10, 6)
        Me.dgvIvas.Name = "dgvIvas"
        Me.dgvIvas.Size = New System.Drawing.Size(405, 128)
        Me.dgvIvas.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(700, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Base Imponible"
        '
        'lblBaseImponible
        '
        Me.lblBaseImponible.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBaseImponible.Location = New System.Drawing.Point(820, 6)
        Me.lblBaseImponible.Name = "lblBaseImponible"
        Me.lblBaseImponible.Size = New System.Drawing.Size(120, 21)
        Me.lblBaseImponible.TabIndex = 2
        Me.lblBaseImponible.Text = "0"
        Me.lblBaseImponible.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(700, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Iva"
        '
        'lblIva
        '
        Me.lblIva.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIva.Location = New System.Drawing.Point(820, 31)
        Me.lblIva.Name = "lblIva"
        Me.lblIva.Size = New System.Drawing.Size(120, 21)
        Me.lblIva.TabIndex = 4
        Me.lblIva.Text = "0"
        Me.lblIva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(700, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "% Retención"
        '
        'txtRet
        '
        Me.txtRet.Location = New System.Drawing.Point(820, 56)
        Me.txtRet.Name = "txtRet"
        Me.txtRet.Size = New System.Drawing.Size(120, 20)
        Me.txtRet.TabIndex = 6
        Me.txtRet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(700, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Retención"
        '
        'lblImpRet
        '
        Me.lblImpRet.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblImpRet.Location = New System.Drawing.Point(820, 81)
        Me.lblImpRet.Name = "lblImpRet"
        Me.lblImpRet.Size = New System.Drawing.Size(120, 21)
        Me.lblImpRet.TabIndex = 8
        Me.lblImpRet.Text = "0"
        Me.lblImpRet.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(700, 110)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Total Factura"
        '
        'lblTotalFra
        '
        Me.lblTotalFra.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotalFra.Location = New System.Drawing.Point(820, 106)
        Me.lblTotalFra.Name = "lblTotalFra"
        Me.lblTotalFra.Size = New System.Drawing.Size(120, 21)
        Me.lblTotalFra.TabIndex = 10
        Me.lblTotalFra.Text = "0"
        Me.lblTotalFra.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmFraFactura
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmFraFactura"
        Me.Text = "Facturas"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.dgvDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvVtos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.dgvAlbaranes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.dgvIvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

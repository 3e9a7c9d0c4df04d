Partial Class frmFraRemesas
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuImprimir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImprRemesa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImprRemesaCta = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalirSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlConfig = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbEntrefechas = New System.Windows.Forms.ComboBox()
        Me.txtFactura = New System.Windows.Forms.TextBox()
        Me.btnListFacturas = New System.Windows.Forms.Button()
        Me.chkFactura = New System.Windows.Forms.CheckBox()
        Me.btnMostrarRecibos = New System.Windows.Forms.Button()
        Me.chkImpresos = New System.Windows.Forms.CheckBox()
        Me.chkSelec = New System.Windows.Forms.CheckBox()
        Me.txtEstado = New System.Windows.Forms.TextBox()
        Me.btnListEstado = New System.Windows.Forms.Button()
        Me.chkEstado = New System.Windows.Forms.CheckBox()
        Me.txtFechaFin = New System.Windows.Forms.TextBox()
        Me.txtFechaIni = New System.Windows.Forms.TextBox()
        Me.chkFechaVto = New System.Windows.Forms.CheckBox()
        Me.chkFechaEmision = New System.Windows.Forms.CheckBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.chkCliente = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.dgvRemesas = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnCalcular = New System.Windows.Forms.Button()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.mnuRecNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuRecNuevoDat = New System.Windows.Forms.ToolStripButton()
        Me.mnuRecDuplicar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRecGuardar = New System.Windows.Forms.ToolStripButton()
        Me.mnuRecEliminar = New System.Windows.Forms.ToolStripButton()
        Me.mnuRecEliminarConRecibos = New System.Windows.Forms.ToolStripButton()
        Me.mnuRecGenerar = New System.Windows.Forms.ToolStripButton()
        Me.lblRemEstRem = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblRemSufijo = New System.Windows.Forms.Label()
        Me.lblRemSEPA = New System.Windows.Forms.Label()
        Me.cmbRemServicio = New System.Windows.Forms.ComboBox()
        Me.lblRemIBAN = New System.Windows.Forms.Label()
        Me.lblRemBIC = New System.Windows.Forms.Label()
        Me.lblRemBanco = New System.Windows.Forms.Label()
        Me.chkRemFinanciada = New System.Windows.Forms.CheckBox()
        Me.lblRemImporte = New System.Windows.Forms.Label()
        Me.lblRemNumRecibos = New System.Windows.Forms.Label()
        Me.txtRemFechaCreacion = New System.Windows.Forms.TextBox()
        Me.txtRemNombre = New System.Windows.Forms.TextBox()
        Me.btnListER = New System.Windows.Forms.Button()
        Me.btnRemNombre = New System.Windows.Forms.Button()
        Me.btnRemFecha = New System.Windows.Forms.Button()
        Me.btnListCtaBanco = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuDetBorrarFila = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetBorrarTodo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDetMovArriba = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetMovAbajo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDetGuardar = New System.Windows.Forms.ToolStripButton()
        Me.dgvRecibos = New System.Windows.Forms.DataGridView()
        Me.dgvRecRem = New System.Windows.Forms.DataGridView()
        Me.pnlConfigRem = New System.Windows.Forms.Panel()
        Me.txtRemCtaBanco = New System.Windows.Forms.TextBox()
        Me.btnRemListCtaBanco = New System.Windows.Forms.Button()
        Me.chkRemCtaBanco = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbRemEntrefechas = New System.Windows.Forms.ComboBox()
        Me.btnMostrarRemesas = New System.Windows.Forms.Button()
        Me.chkRemImpresos = New System.Windows.Forms.CheckBox()
        Me.chkRemSelec = New System.Windows.Forms.CheckBox()
        Me.txtRemEstado = New System.Windows.Forms.TextBox()
        Me.btnRemListEstado = New System.Windows.Forms.Button()
        Me.chkRemEstado = New System.Windows.Forms.CheckBox()
        Me.txtRemFechaFin = New System.Windows.Forms.TextBox()
        Me.txtRemFechaIni = New System.Windows.Forms.TextBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.chkRemFechaCreacion = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1.SuspendLayout()
        Me.pnlConfig.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvRemesas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.dgvRecibos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvRecRem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlConfigRem.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImprimir, Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(848, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuImprimir
        '
        Me.mnuImprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImprRemesa, Me.mnuImprRemesaCta})
        Me.mnuImprimir.Name = "mnuImprimir"
        Me.mnuImprimir.Size = New System.Drawing.Size(65, 20)
        Me.mnuImprimir.Text = "Imprimir"
        '
        'mnuImprRemesa
        '
        Me.mnuImprRemesa.Name = "mnuImprRemesa"
        Me.mnuImprRemesa.Size = New System.Drawing.Size(136, 22)
        Me.mnuImprRemesa.Text = "Remesa"
        Me.mnuImprRemesa.ToolTipText = "Imprimir Remesa"
        '
        'mnuImprRemesaCta
        '
        Me.mnuImprRemesaCta.Name = "mnuImprRemesaCta"
        Me.mnuImprRemesaCta.Size = New System.Drawing.Size(136, 22)
        Me.mnuImprRemesaCta.Text = "Remesa Cta"
        Me.mnuImprRemesaCta.ToolTipText = "Imprimir Remesa con Cta Cliente"
        '
        'mnuSalir
        '
        Me.mnuSalir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalirSalir})
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(41, 20)
        Me.mnuSalir.Text = "Salir"
        '
        'mnuSalirSalir
        '
        Me.mnuSalirSalir.Name = "mnuSalirSalir"
        Me.mnuSalirSalir.Size = New System.Drawing.Size(96, 22)
        Me.mnuSalirSalir.Text = "Salir"
        '
        'pnlConfig
        '
        Me.pnlConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlConfig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConfig.Controls.Add(Me.Label4)
        Me.pnlConfig.Controls.Add(Me.cmbEntrefechas)
        Me.pnlConfig.Controls.Add(Me.txtFactura)
        Me.pnlConfig.Controls.Add(Me.btnListFacturas)
        Me.pnlConfig.Controls.Add(Me.chkFactura)
        Me.pnlConfig.Controls.Add(Me.btnMostrarRecibos)
        Me.pnlConfig.Controls.Add(Me.chkImpresos)
        Me.pnlConfig.Controls.Add(Me.chkSelec)
        Me.pnlConfig.Controls.Add(Me.txtEstado)
        Me.pnlConfig.Controls.Add(Me.btnListEstado)
        Me.pnlConfig.Controls.Add(Me.chkEstado)
        Me.pnlConfig.Controls.Add(Me.txtFechaFin)
        Me.pnlConfig.Controls.Add(Me.txtFechaIni)
        Me.pnlConfig.Controls.Add(Me.chkFechaVto)
        Me.pnlConfig.Controls.Add(Me.chkFechaEmision)
        Me.pnlConfig.Controls.Add(Me.txtCliente)
        Me.pnlConfig.Controls.Add(Me.btnListClientes)
        Me.pnlConfig.Controls.Add(Me.chkCliente)
        Me.pnlConfig.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlConfig.Location = New System.Drawing.Point(1041, 0)
        Me.pnlConfig.Name = "pnlConfig"
        Me.pnlConfig.Size = New System.Drawing.Size(193, 683)
        Me.pnlConfig.TabIndex = 2
        Me.pnlConfig.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(52, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 16)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "RECIBOS"
        '
        'cmbEntrefechas
        '
        Me.cmbEntrefechas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEntrefechas.FormattingEnabled = True
        Me.cmbEntrefechas.Location = New System.Drawing.Point(16, 249)
        Me.cmbEntrefechas.Name = "cmbEntrefechas"
        Me.cmbEntrefechas.Size = New System.Drawing.Size(164, 21)
        Me.cmbEntrefechas.TabIndex = 21
        '
        'txtFactura
        '
        Me.txtFactura.Location = New System.Drawing.Point(16, 105)
        Me.txtFactura.Name = "txtFactura"
        Me.txtFactura.Size = New System.Drawing.Size(164, 20)
        Me.txtFactura.TabIndex = 2
        '
        'btnListFacturas
        '
        Me.btnListFacturas.Image = My.Resources.Resources.ListBox_241
        Me.btnListFacturas.Location = New System.Drawing.Point(148, 67)
        Me.btnListFacturas.Name = "btnListFacturas"
        Me.btnListFacturas.Size = New System.Drawing.Size(32, 32)
        Me.btnListFacturas.TabIndex = 1
        Me.btnListFacturas.UseVisualStyleBackColor = True
        '
        'chkFactura
        '
        Me.chkFactura.AutoSize = True
        Me.chkFactura.Location = New System.Drawing.Point(16, 82)
        Me.chkFactura.Name = "chkFactura"
        Me.chkFactura.Size = New System.Drawing.Size(62, 17)
        Me.chkFactura.TabIndex = 0
        Me.chkFactura.Text = "Factura"
        Me.chkFactura.UseVisualStyleBackColor = True
        '
        'btnMostrarRecibos
        '
        Me.btnMostrarRecibos.Location = New System.Drawing.Point(37, 451)
        Me.btnMostrarRecibos.Name = "btnMostrarRecibos"
        Me.btnMostrarRecibos.Size = New System.Drawing.Size(75, 23)
        Me.btnMostrarRecibos.TabIndex = 15
        Me.btnMostrarRecibos.Text = "Mostrar"
        Me.btnMostrarRecibos.UseVisualStyleBackColor = True
        '
        'chkImpresos
        '
        Me.chkImpresos.AutoSize = True
        Me.chkImpresos.Location = New System.Drawing.Point(16, 428)
        Me.chkImpresos.Name = "chkImpresos"
        Me.chkImpresos.Size = New System.Drawing.Size(68, 17)
        Me.chkImpresos.TabIndex = 14
        Me.chkImpresos.Text = "Impresos"
        Me.chkImpresos.UseVisualStyleBackColor = True
        '
        'chkSelec
        '
        Me.chkSelec.AutoSize = True
        Me.chkSelec.Location = New System.Drawing.Point(16, 402)
        Me.chkSelec.Name = "chkSelec"
        Me.chkSelec.Size = New System.Drawing.Size(96, 17)
        Me.chkSelec.TabIndex = 13
        Me.chkSelec.Text = "Seleccionados"
        Me.chkSelec.UseVisualStyleBackColor = True
        '
        'txtEstado
        '
        Me.txtEstado.Location = New System.Drawing.Point(16, 367)
        Me.txtEstado.Name = "txtEstado"
        Me.txtEstado.Size = New System.Drawing.Size(164, 20)
        Me.txtEstado.TabIndex = 12
        '
        'btnListEstado
        '
        Me.btnListEstado.Image = My.Resources.Resources.ListBox_241
        Me.btnListEstado.Location = New System.Drawing.Point(147, 329)
        Me.btnListEstado.Name = "btnListEstado"
        Me.btnListEstado.Size = New System.Drawing.Size(32, 32)
        Me.btnListEstado.TabIndex = 11
        Me.btnListEstado.UseVisualStyleBackColor = True
        '
        'chkEstado
        '
        Me.chkEstado.AutoSize = True
        Me.chkEstado.Location = New System.Drawing.Point(16, 344)
        Me.chkEstado.Name = "chkEstado"
        Me.chkEstado.Size = New System.Drawing.Size(59, 17)
        Me.chkEstado.TabIndex = 10
        Me.chkEstado.Text = "Estado"
        Me.chkEstado.UseVisualStyleBackColor = True
        '
        'txtFechaFin
        '
        Me.txtFechaFin.Location = New System.Drawing.Point(16, 303)
        Me.txtFechaFin.Name = "txtFechaFin"
        Me.txtFechaFin.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaFin.TabIndex = 9
        '
        'txtFechaIni
        '
        Me.txtFechaIni.Location = New System.Drawing.Point(16, 277)
        Me.txtFechaIni.Name = "txtFechaIni"
        Me.txtFechaIni.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaIni.TabIndex = 8
        '
        'chkFechaVto
        '
        Me.chkFechaVto.AutoSize = True
        Me.chkFechaVto.Location = New System.Drawing.Point(16, 227)
        Me.chkFechaVto.Name = "chkFechaVto"
        Me.chkFechaVto.Size = New System.Drawing.Size(132, 17)
        Me.chkFechaVto.TabIndex = 7
        Me.chkFechaVto.Text = "Fecha de Vencimiento"
        Me.chkFechaVto.UseVisualStyleBackColor = True
        '
        'chkFechaEmision
        '
        Me.chkFechaEmision.AutoSize = True
        Me.chkFechaEmision.Location = New System.Drawing.Point(16, 204)
        Me.chkFechaEmision.Name = "chkFechaEmision"
        Me.chkFechaEmision.Size = New System.Drawing.Size(110, 17)
        Me.chkFechaEmision.TabIndex = 6
        Me.chkFechaEmision.Text = "Fecha de Emision"
        Me.chkFechaEmision.UseVisualStyleBackColor = True
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(16, 173)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(164, 20)
        Me.txtCliente.TabIndex = 5
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(148, 135)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 4
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'chkCliente
        '
        Me.chkCliente.AutoSize = True
        Me.chkCliente.Location = New System.Drawing.Point(16, 150)
        Me.chkCliente.Name = "chkCliente"
        Me.chkCliente.Size = New System.Drawing.Size(58, 17)
        Me.chkCliente.TabIndex = 3
        Me.chkCliente.Text = "Cliente"
        Me.chkCliente.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(0, 24)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1035, 323)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgvRemesas)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1027, 297)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Listado"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'dgvRemesas
        '
        Me.dgvRemesas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRemesas.Location = New System.Drawing.Point(19, 10)
        Me.dgvRemesas.Name = "dgvRemesas"
        Me.dgvRemesas.Size = New System.Drawing.Size(933, 267)
        Me.dgvRemesas.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnCalcular)
        Me.TabPage2.Controls.Add(Me.ToolStrip2)
        Me.TabPage2.Controls.Add(Me.lblRemEstRem)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.lblRemSufijo)
        Me.TabPage2.Controls.Add(Me.lblRemSEPA)
        Me.TabPage2.Controls.Add(Me.cmbRemServicio)
        Me.TabPage2.Controls.Add(Me.lblRemIBAN)
        Me.TabPage2.Controls.Add(Me.lblRemBIC)
        Me.TabPage2.Controls.Add(Me.lblRemBanco)
        Me.TabPage2.Controls.Add(Me.chkRemFinanciada)
        Me.TabPage2.Controls.Add(Me.lblRemImporte)
        Me.TabPage2.Controls.Add(Me.lblRemNumRecibos)
        Me.TabPage2.Controls.Add(Me.txtRemFechaCreacion)
        Me.TabPage2.Controls.Add(Me.txtRemNombre)
        Me.TabPage2.Controls.Add(Me.btnListER)
        Me.TabPage2.Controls.Add(Me.btnRemNombre)
        Me.TabPage2.Controls.Add(Me.btnRemFecha)
        Me.TabPage2.Controls.Add(Me.btnListCtaBanco)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1027, 297)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Remesas"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnCalcular
        '
        Me.btnCalcular.Image = My.Resources.Resources.Aceptar_24t
        Me.btnCalcular.Location = New System.Drawing.Point(837, 245)
        Me.btnCalcular.Name = "btnCalcular"
        Me.btnCalcular.Size = New System.Drawing.Size(32, 32)
        Me.btnCalcular.TabIndex = 50
        Me.btnCalcular.UseVisualStyleBackColor = True
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRecNuevo, Me.mnuRecNuevoDat, Me.mnuRecDuplicar, Me.ToolStripSeparator4, Me.mnuRecGuardar, Me.mnuRecEliminar, Me.mnuRecEliminarConRecibos, Me.mnuRecGenerar})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(922, 21)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(29, 211)
        Me.ToolStrip2.TabIndex = 49
        Me.ToolStrip2.TabStop = True
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'mnuRecNuevo
        '
        Me.mnuRecNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecNuevo.Image = My.Resources.Resources.nuevoN_24t
        Me.mnuRecNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecNuevo.Name = "mnuRecNuevo"
        Me.mnuRecNuevo.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecNuevo.Text = "Nuevo"
        Me.mnuRecNuevo.ToolTipText = "Nuevo (Campos en blanco)"
        '
        'mnuRecNuevoDat
        '
        Me.mnuRecNuevoDat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecNuevoDat.Image = My.Resources.Resources.nuevoD_N_24t
        Me.mnuRecNuevoDat.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecNuevoDat.Name = "mnuRecNuevoDat"
        Me.mnuRecNuevoDat.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecNuevoDat.Text = "NuevoDat"
        Me.mnuRecNuevoDat.ToolTipText = "Nuevo (Deja los datos existentes)"
        '
        'mnuRecDuplicar
        '
        Me.mnuRecDuplicar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecDuplicar.Image = My.Resources.Resources.duploD_N_24b
        Me.mnuRecDuplicar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecDuplicar.Name = "mnuRecDuplicar"
        Me.mnuRecDuplicar.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecDuplicar.Text = "Duplicar"
        Me.mnuRecDuplicar.ToolTipText = "Duplicar Remesa"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(27, 6)
        '
        'mnuRecGuardar
        '
        Me.mnuRecGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecGuardar.Image = My.Resources.Resources.grabarN_24t
        Me.mnuRecGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecGuardar.Name = "mnuRecGuardar"
        Me.mnuRecGuardar.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecGuardar.Text = "Guardar"
        Me.mnuRecGuardar.ToolTipText = "Guardar Remesa"
        '
        'mnuRecEliminar
        '
        Me.mnuRecEliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecEliminar.Image = My.Resources.Resources.eliminarN_24t
        Me.mnuRecEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecEliminar.Name = "mnuRecEliminar"
        Me.mnuRecEliminar.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecEliminar.Text = "Eliminar"
        Me.mnuRecEliminar.ToolTipText = "Eliminar Remesa (No sus Recibos)"
        '
        'mnuRecEliminarConRecibos
        '
        Me.mnuRecEliminarConRecibos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecEliminarConRecibos.Image = My.Resources.Resources.eliminarRecN_24t
        Me.mnuRecEliminarConRecibos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecEliminarConRecibos.Name = "mnuRecEliminarConRecibos"
        Me.mnuRecEliminarConRecibos.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecEliminarConRecibos.Text = "Eliminar Remesa con Recibos"
        Me.mnuRecEliminarConRecibos.ToolTipText = "Eliminar Remesa y sus Recibos"
        '
        'mnuRecGenerar
        '
        Me.mnuRecGenerar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecGenerar.Image = My.Resources.Resources.ARCHIVO
        Me.mnuRecGenerar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecGenerar.Name = "mnuRecGenerar"
        Me.mnuRecGenerar.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecGenerar.Text = "Generar Remesa en Archivo XML"
        '
        'lblRemEstRem
        '
        Me.lblRemEstRem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemEstRem.Location = New System.Drawing.Point(46, 250)
        Me.lblRemEstRem.Name = "lblRemEstRem"
        Me.lblRemEstRem.Size = New System.Drawing.Size(100, 23)
        Me.lblRemEstRem.TabIndex = 47
        Me.lblRemEstRem.Text = "Estado Remesa"
        Me.lblRemEstRem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Fecha creación"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Nombre Remesa"
        '
        'lblRemSufijo
        '
        Me.lblRemSufijo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemSufijo.Location = New System.Drawing.Point(645, 207)
        Me.lblRemSufijo.Name = "lblRemSufijo"
        Me.lblRemSufijo.Size = New System.Drawing.Size(100, 23)
        Me.lblRemSufijo.TabIndex = 29
        Me.lblRemSufijo.Text = "Sufijo"
        Me.lblRemSufijo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRemSEPA
        '
        Me.lblRemSEPA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemSEPA.Location = New System.Drawing.Point(210, 250)
        Me.lblRemSEPA.Name = "lblRemSEPA"
        Me.lblRemSEPA.Size = New System.Drawing.Size(100, 23)
        Me.lblRemSEPA.TabIndex = 23
        Me.lblRemSEPA.Text = "Servicio SEPA"
        Me.lblRemSEPA.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbRemServicio
        '
        Me.cmbRemServicio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRemServicio.FormattingEnabled = True
        Me.cmbRemServicio.Location = New System.Drawing.Point(338, 252)
        Me.cmbRemServicio.Name = "cmbRemServicio"
        Me.cmbRemServicio.Size = New System.Drawing.Size(77, 21)
        Me.cmbRemServicio.TabIndex = 22
        '
        'lblRemIBAN
        '
        Me.lblRemIBAN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemIBAN.Location = New System.Drawing.Point(387, 207)
        Me.lblRemIBAN.Name = "lblRemIBAN"
        Me.lblRemIBAN.Size = New System.Drawing.Size(227, 23)
        Me.lblRemIBAN.TabIndex = 7
        Me.lblRemIBAN.Text = "IBAN"
        Me.lblRemIBAN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRemBIC
        '
        Me.lblRemBIC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemBIC.Location = New System.Drawing.Point(255, 207)
        Me.lblRemBIC.Name = "lblRemBIC"
        Me.lblRemBIC.Size = New System.Drawing.Size(100, 23)
        Me.lblRemBIC.TabIndex = 6
        Me.lblRemBIC.Text = "BIC"
        Me.lblRemBIC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRemBanco
        '
        Me.lblRemBanco.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemBanco.Location = New System.Drawing.Point(46, 207)
        Me.lblRemBanco.Name = "lblRemBanco"
        Me.lblRemBanco.Size = New System.Drawing.Size(179, 23)
        Me.lblRemBanco.TabIndex = 5
        Me.lblRemBanco.Text = "Banco"
        Me.lblRemBanco.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkRemFinanciada
        '
        Me.chkRemFinanciada.AutoSize = True
        Me.chkRemFinanciada.Location = New System.Drawing.Point(462, 254)
        Me.chkRemFinanciada.Name = "chkRemFinanciada"
        Me.chkRemFinanciada.Size = New System.Drawing.Size(78, 17)
        Me.chkRemFinanciada.TabIndex = 4
        Me.chkRemFinanciada.Text = "Financiada"
        Me.chkRemFinanciada.UseVisualStyleBackColor = True
        '
        'lblRemImporte
        '
        Me.lblRemImporte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemImporte.Location = New System.Drawing.Point(706, 250)
        Me.lblRemImporte.Name = "lblRemImporte"
        Me.lblRemImporte.Size = New System.Drawing.Size(100, 23)
        Me.lblRemImporte.TabIndex = 3
        Me.lblRemImporte.Text = "Label1"
        Me.lblRemImporte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRemNumRecibos
        '
        Me.lblRemNumRecibos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemNumRecibos.Location = New System.Drawing.Point(581, 250)
        Me.lblRemNumRecibos.Name = "lblRemNumRecibos"
        Me.lblRemNumRecibos.Size = New System.Drawing.Size(100, 23)
        Me.lblRemNumRecibos.TabIndex = 2
        Me.lblRemNumRecibos.Text = "Label1"
        Me.lblRemNumRecibos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRemFechaCreacion
        '
        Me.txtRemFechaCreacion.Location = New System.Drawing.Point(146, 58)
        Me.txtRemFechaCreacion.Name = "txtRemFechaCreacion"
        Me.txtRemFechaCreacion.Size = New System.Drawing.Size(137, 20)
        Me.txtRemFechaCreacion.TabIndex = 1
        Me.txtRemFechaCreacion.Text = "Fecha Remesa"
        '
        'txtRemNombre
        '
        Me.txtRemNombre.Location = New System.Drawing.Point(146, 21)
        Me.txtRemNombre.Name = "txtRemNombre"
        Me.txtRemNombre.Size = New System.Drawing.Size(226, 20)
        Me.txtRemNombre.TabIndex = 0
        Me.txtRemNombre.Text = "Nombre Remesa"
        '
        'btnListER
        '
        Me.btnListER.Image = My.Resources.Resources.ListBox_241
        Me.btnListER.Location = New System.Drawing.Point(162, 245)
        Me.btnListER.Name = "btnListER"
        Me.btnListER.Size = New System.Drawing.Size(32, 32)
        Me.btnListER.TabIndex = 48
        Me.btnListER.UseVisualStyleBackColor = True
        '
        'btnRemNombre
        '
        Me.btnRemNombre.Image = My.Resources.Resources.Aceptar_24t
        Me.btnRemNombre.Location = New System.Drawing.Point(407, 14)
        Me.btnRemNombre.Name = "btnRemNombre"
        Me.btnRemNombre.Size = New System.Drawing.Size(32, 32)
        Me.btnRemNombre.TabIndex = 44
        Me.btnRemNombre.UseVisualStyleBackColor = True
        '
        'btnRemFecha
        '
        Me.btnRemFecha.Image = My.Resources.Resources.Aceptar_24t
        Me.btnRemFecha.Location = New System.Drawing.Point(310, 51)
        Me.btnRemFecha.Name = "btnRemFecha"
        Me.btnRemFecha.Size = New System.Drawing.Size(32, 32)
        Me.btnRemFecha.TabIndex = 43
        Me.btnRemFecha.UseVisualStyleBackColor = True
        '
        'btnListCtaBanco
        '
        Me.btnListCtaBanco.Image = My.Resources.Resources.ListBox_241
        Me.btnListCtaBanco.Location = New System.Drawing.Point(774, 202)
        Me.btnListCtaBanco.Name = "btnListCtaBanco"
        Me.btnListCtaBanco.Size = New System.Drawing.Size(32, 32)
        Me.btnListCtaBanco.TabIndex = 28
        Me.btnListCtaBanco.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ToolStrip1)
        Me.TabPage3.Controls.Add(Me.dgvRecibos)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1027, 297)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Recibos"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDetBorrarFila, Me.mnuDetBorrarTodo, Me.ToolStripSeparator1, Me.mnuDetMovArriba, Me.mnuDetMovAbajo, Me.ToolStripSeparator2, Me.mnuDetGuardar})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(976, 10)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(29, 159)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip2"
        '
        'mnuDetBorrarFila
        '
        Me.mnuDetBorrarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarFila.Image = My.Resources.Resources.gRowCleart
        Me.mnuDetBorrarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarFila.Name = "mnuDetBorrarFila"
        Me.mnuDetBorrarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarFila.Text = "Borrar Fila"
        Me.mnuDetBorrarFila.ToolTipText = "Borrar Recibo Activo de la Remesa"
        '
        'mnuDetBorrarTodo
        '
        Me.mnuDetBorrarTodo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarTodo.Image = My.Resources.Resources.gCleart
        Me.mnuDetBorrarTodo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarTodo.Name = "mnuDetBorrarTodo"
        Me.mnuDetBorrarTodo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarTodo.Text = "Borrar Todo"
        Me.mnuDetBorrarTodo.ToolTipText = "Borrar todos los Recibos de la Remesa"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(27, 6)
        '
        'mnuDetMovArriba
        '
        Me.mnuDetMovArriba.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovArriba.Image = My.Resources.Resources.b_abj_24t
        Me.mnuDetMovArriba.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovArriba.Name = "mnuDetMovArriba"
        Me.mnuDetMovArriba.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovArriba.Text = "Mover Recibo Activo a Remesa"
        '
        'mnuDetMovAbajo
        '
        Me.mnuDetMovAbajo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovAbajo.Image = My.Resources.Resources.b_dabj_24t
        Me.mnuDetMovAbajo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovAbajo.Name = "mnuDetMovAbajo"
        Me.mnuDetMovAbajo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovAbajo.Text = "Mover Recibos Sel a Remesa"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(27, 6)
        '
        'mnuDetGuardar
        '
        Me.mnuDetGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetGuardar.Image = My.Resources.Resources.grabarN_24t
        Me.mnuDetGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetGuardar.Name = "mnuDetGuardar"
        Me.mnuDetGuardar.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetGuardar.Text = "Guardar"
        Me.mnuDetGuardar.ToolTipText = "Guardar cambios Columna Sel"
        '
        'dgvRecibos
        '
        Me.dgvRecibos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRecibos.Location = New System.Drawing.Point(19, 10)
        Me.dgvRecibos.Name = "dgvRecibos"
        Me.dgvRecibos.Size = New System.Drawing.Size(933, 267)
        Me.dgvRecibos.TabIndex = 0
        '
        'dgvRecRem
        '
        Me.dgvRecRem.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRecRem.Location = New System.Drawing.Point(23, 364)
        Me.dgvRecRem.Name = "dgvRecRem"
        Me.dgvRecRem.Size = New System.Drawing.Size(933, 250)
        Me.dgvRecRem.TabIndex = 4
        '
        'pnlConfigRem
        '
        Me.pnlConfigRem.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlConfigRem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConfigRem.Controls.Add(Me.txtRemCtaBanco)
        Me.pnlConfigRem.Controls.Add(Me.btnRemListCtaBanco)
        Me.pnlConfigRem.Controls.Add(Me.chkRemCtaBanco)
        Me.pnlConfigRem.Controls.Add(Me.Label3)
        Me.pnlConfigRem.Controls.Add(Me.cmbRemEntrefechas)
        Me.pnlConfigRem.Controls.Add(Me.btnMostrarRemesas)
        Me.pnlConfigRem.Controls.Add(Me.chkRemImpresos)
        Me.pnlConfigRem.Controls.Add(Me.chkRemSelec)
        Me.pnlConfigRem.Controls.Add(Me.txtRemEstado)
        Me.pnlConfigRem.Controls.Add(Me.btnRemListEstado)
        Me.pnlConfigRem.Controls.Add(Me.chkRemEstado)
        Me.pnlConfigRem.Controls.Add(Me.txtRemFechaFin)
        Me.pnlConfigRem.Controls.Add(Me.txtRemFechaIni)
        Me.pnlConfigRem.Controls.Add(Me.CheckBox5)
        Me.pnlConfigRem.Controls.Add(Me.chkRemFechaCreacion)
        Me.pnlConfigRem.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlConfigRem.Location = New System.Drawing.Point(848, 0)
        Me.pnlConfigRem.Name = "pnlConfigRem"
        Me.pnlConfigRem.Size = New System.Drawing.Size(193, 683)
        Me.pnlConfigRem.TabIndex = 5
        '
        'txtRemCtaBanco
        '
        Me.txtRemCtaBanco.Location = New System.Drawing.Point(15, 173)
        Me.txtRemCtaBanco.Name = "txtRemCtaBanco"
        Me.txtRemCtaBanco.Size = New System.Drawing.Size(164, 20)
        Me.txtRemCtaBanco.TabIndex = 25
        '
        'btnRemListCtaBanco
        '
        Me.btnRemListCtaBanco.Image = My.Resources.Resources.ListBox_241
        Me.btnRemListCtaBanco.Location = New System.Drawing.Point(147, 135)
        Me.btnRemListCtaBanco.Name = "btnRemListCtaBanco"
        Me.btnRemListCtaBanco.Size = New System.Drawing.Size(32, 32)
        Me.btnRemListCtaBanco.TabIndex = 24
        Me.btnRemListCtaBanco.UseVisualStyleBackColor = True
        '
        'chkRemCtaBanco
        '
        Me.chkRemCtaBanco.AutoSize = True
        Me.chkRemCtaBanco.Location = New System.Drawing.Point(15, 150)
        Me.chkRemCtaBanco.Name = "chkRemCtaBanco"
        Me.chkRemCtaBanco.Size = New System.Drawing.Size(94, 17)
        Me.chkRemCtaBanco.TabIndex = 23
        Me.chkRemCtaBanco.Text = "Cuenta Banco"
        Me.chkRemCtaBanco.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(52, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 16)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "REMESAS"
        '
        'cmbRemEntrefechas
        '
        Me.cmbRemEntrefechas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRemEntrefechas.FormattingEnabled = True
        Me.cmbRemEntrefechas.Location = New System.Drawing.Point(15, 249)
        Me.cmbRemEntrefechas.Name = "cmbRemEntrefechas"
        Me.cmbRemEntrefechas.Size = New System.Drawing.Size(164, 21)
        Me.cmbRemEntrefechas.TabIndex = 21
        '
        'btnMostrarRemesas
        '
        Me.btnMostrarRemesas.Location = New System.Drawing.Point(36, 451)
        Me.btnMostrarRemesas.Name = "btnMostrarRemesas"
        Me.btnMostrarRemesas.Size = New System.Drawing.Size(75, 23)
        Me.btnMostrarRemesas.TabIndex = 15
        Me.btnMostrarRemesas.Text = "Mostrar"
        Me.btnMostrarRemesas.UseVisualStyleBackColor = True
        '
        'chkRemImpresos
        '
        Me.chkRemImpresos.AutoSize = True
        Me.chkRemImpresos.Location = New System.Drawing.Point(15, 428)
        Me.chkRemImpresos.Name = "chkRemImpresos"
        Me.chkRemImpresos.Size = New System.Drawing.Size(68, 17)
        Me.chkRemImpresos.TabIndex = 14
        Me.chkRemImpresos.Text = "Impresos"
        Me.chkRemImpresos.UseVisualStyleBackColor = True
        '
        'chkRemSelec
        '
        Me.chkRemSelec.AutoSize = True
        Me.chkRemSelec.Location = New System.Drawing.Point(15, 402)
        Me.chkRemSelec.Name = "chkRemSelec"
        Me.chkRemSelec.Size = New System.Drawing.Size(96, 17)
        Me.chkRemSelec.TabIndex = 13
        Me.chkRemSelec.Text = "Seleccionados"
        Me.chkRemSelec.UseVisualStyleBackColor = True
        '
        'txtRemEstado
        '
        Me.txtRemEstado.Location = New System.Drawing.Point(15, 367)
        Me.txtRemEstado.Name = "txtRemEstado"
        Me.txtRemEstado.Size = New System.Drawing.Size(164, 20)
        Me.txtRemEstado.TabIndex = 12
        '
        'btnRemListEstado
        '
        Me.btnRemListEstado.Image = My.Resources.Resources.ListBox_241
        Me.btnRemListEstado.Location = New System.Drawing.Point(146, 329)
        Me.btnRemListEstado.Name = "btnRemListEstado"
        Me.btnRemListEstado.Size = New System.Drawing.Size(32, 32)
        Me.btnRemListEstado.TabIndex = 11
        Me.btnRemListEstado.UseVisualStyleBackColor = True
        '
        'chkRemEstado
        '
        Me.chkRemEstado.AutoSize = True
        Me.chkRemEstado.Location = New System.Drawing.Point(15, 344)
        Me.chkRemEstado.Name = "chkRemEstado"
        Me.chkRemEstado.Size = New System.Drawing.Size(59, 17)
        Me.chkRemEstado.TabIndex = 10
        Me.chkRemEstado.Text = "Estado"
        Me.chkRemEstado.UseVisualStyleBackColor = True
        '
        'txtRemFechaFin
        '
        Me.txtRemFechaFin.Location = New System.Drawing.Point(15, 303)
        Me.txtRemFechaFin.Name = "txtRemFechaFin"
        Me.txtRemFechaFin.Size = New System.Drawing.Size(164, 20)
        Me.txtRemFechaFin.TabIndex = 9
        '
        'txtRemFechaIni
        '
        Me.txtRemFechaIni.Location = New System.Drawing.Point(15, 277)
        Me.txtRemFechaIni.Name = "txtRemFechaIni"
        Me.txtRemFechaIni.Size = New System.Drawing.Size(164, 20)
        Me.txtRemFechaIni.TabIndex = 8
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(15, 227)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(132, 17)
        Me.CheckBox5.TabIndex = 7
        Me.CheckBox5.Text = "Fecha de Vencimiento"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'chkRemFechaCreacion
        '
        Me.chkRemFechaCreacion.AutoSize = True
        Me.chkRemFechaCreacion.Location = New System.Drawing.Point(15, 204)
        Me.chkRemFechaCreacion.Name = "chkRemFechaCreacion"
        Me.chkRemFechaCreacion.Size = New System.Drawing.Size(110, 17)
        Me.chkRemFechaCreacion.TabIndex = 6
        Me.chkRemFechaCreacion.Text = "Fecha de Emision"
        Me.chkRemFechaCreacion.UseVisualStyleBackColor = True
        '
        'frmFraRemesas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.dgvRecRem)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.pnlConfigRem)
        Me.Controls.Add(Me.pnlConfig)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmFraRemesas"
        Me.Text = "Remesas de Cobros"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.pnlConfig.ResumeLayout(False)
        Me.pnlConfig.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.dgvRemesas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.dgvRecibos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvRecRem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlConfigRem.ResumeLayout(False)
        Me.pnlConfigRem.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

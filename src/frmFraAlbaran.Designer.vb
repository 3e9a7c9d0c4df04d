<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraAlbaran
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuFichaAbrir = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaGuardar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaEliminar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNumAlb = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFechaAlb = New System.Windows.Forms.TextBox()
        Me.btnFechaAlb = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCliCodigo = New System.Windows.Forms.TextBox()
        Me.txtCliNombre = New System.Windows.Forms.TextBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.txtCliDireccion = New System.Windows.Forms.TextBox()
        Me.txtCliNIF = New System.Windows.Forms.TextBox()
        Me.lblNumFra = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.dgvDetalles = New System.Windows.Forms.DataGridView()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.mnuDetAdd = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetIns = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetBorrarFila = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetEliminarFila = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetListProd = New System.Windows.Forms.ToolStripButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFP = New System.Windows.Forms.TextBox()
        Me.btnListFP = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtObservCliente = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtObservAlbaranInt = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtObservAlbaranImp = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtObservFactura = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dgvIvas = New System.Windows.Forms.DataGridView()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblBaseImponible = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblIva = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblTotalAlb = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.dgvIvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichaAbrir, Me.mnuFichaNuevo, Me.mnuFichaGuardar, Me.mnuFichaEliminar, Me.mnuFichaSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1234, 29)
        Me.ToolStrip1.TabIndex = 0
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
        Me.mnuFichaAbrir.ToolTipText = "Abrir Albaran. Listado de Albaranes"
        '
        'mnuFichaNuevo
        '
        Me.mnuFichaNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevo.Image = My.Resources.Resources.nuevoN_24t
        Me.mnuFichaNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevo.Name = "mnuFichaNuevo"
        Me.mnuFichaNuevo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevo.Text = "Nuevo"
        Me.mnuFichaNuevo.ToolTipText = "Nuevo Albaran"
        '
        'mnuFichaGuardar
        '
        Me.mnuFichaGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaGuardar.Image = My.Resources.Resources.grabarN_24t
        Me.mnuFichaGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaGuardar.Name = "mnuFichaGuardar"
        Me.mnuFichaGuardar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaGuardar.Text = "Guardar"
        Me.mnuFichaGuardar.ToolTipText = "Guardar Albaran"
        '
        'mnuFichaEliminar
        '
        Me.mnuFichaEliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaEliminar.Image = My.Resources.Resources.eliminarN_24t
        Me.mnuFichaEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaEliminar.Name = "mnuFichaEliminar"
        Me.mnuFichaEliminar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaEliminar.Text = "Eliminar"
        Me.mnuFichaEliminar.ToolTipText = "Eliminar Albaran"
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
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtNumAlb)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtFechaAlb)
        Me.Panel1.Controls.Add(Me.btnFechaAlb)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtCliCodigo)
        Me.Panel1.Controls.Add(Me.txtCliNombre)
        Me.Panel1.Controls.Add(Me.btnListClientes)
        Me.Panel1.Controls.Add(Me.txtCliDireccion)
        Me.Panel1.Controls.Add(Me.txtCliNIF)
        Me.Panel1.Location = New System.Drawing.Point(12, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(960, 68)
        Me.Panel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Albaran Nº :"
        '
        'txtNumAlb
        '
        Me.txtNumAlb.Location = New System.Drawing.Point(80, 7)
        Me.txtNumAlb.Name = "txtNumAlb"
        Me.txtNumAlb.Size = New System.Drawing.Size(80, 20)
        Me.txtNumAlb.TabIndex = 1
        Me.txtNumAlb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Fecha :"
        '
        'txtFechaAlb
        '
        Me.txtFechaAlb.Location = New System.Drawing.Point(80, 37)
        Me.txtFechaAlb.Name = "txtFechaAlb"
        Me.txtFechaAlb.Size = New System.Drawing.Size(80, 20)
        Me.txtFechaAlb.TabIndex = 3
        '
        'btnFechaAlb
        '
        Me.btnFechaAlb.Location = New System.Drawing.Point(164, 36)
        Me.btnFechaAlb.Name = "btnFechaAlb"
        Me.btnFechaAlb.Size = New System.Drawing.Size(24, 22)
        Me.btnFechaAlb.TabIndex = 4
        Me.btnFechaAlb.Text = "..."
        Me.btnFechaAlb.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Cliente :"
        '
        'txtCliCodigo
        '
        Me.txtCliCodigo.Location = New System.Drawing.Point(275, 7)
        Me.txtCliCodigo.Name = "txtCliCodigo"
        Me.txtCliCodigo.ReadOnly = True
        Me.txtCliCodigo.Size = New System.Drawing.Size(90, 20)
        Me.txtCliCodigo.TabIndex = 6
        '
        'txtCliNombre
        '
        Me.txtCliNombre.Location = New System.Drawing.Point(370, 7)
        Me.txtCliNombre.Name = "txtCliNombre"
        Me.txtCliNombre.ReadOnly = True
        Me.txtCliNombre.Size = New System.Drawing.Size(400, 20)
        Me.txtCliNombre.TabIndex = 7
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = My.Resources.Resources.ListBox_24
        Me.btnListClientes.Location = New System.Drawing.Point(776, 4)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(30, 26)
        Me.btnListClientes.TabIndex = 8
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'txtCliDireccion
        '
        Me.txtCliDireccion.Location = New System.Drawing.Point(275, 37)
        Me.txtCliDireccion.Name = "txtCliDireccion"
        Me.txtCliDireccion.ReadOnly = True
        Me.txtCliDireccion.Size = New System.Drawing.Size(400, 20)
        Me.txtCliDireccion.TabIndex = 9
        '
        'txtCliNIF
        '
        Me.txtCliNIF.Location = New System.Drawing.Point(680, 37)
        Me.txtCliNIF.Name = "txtCliNIF"
        Me.txtCliNIF.ReadOnly = True
        Me.txtCliNIF.Size = New System.Drawing.Size(90, 20)
        Me.txtCliNIF.TabIndex = 10
        '
        'lblNumFra
        '
        Me.lblNumFra.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumFra.Location = New System.Drawing.Point(12, 108)
        Me.lblNumFra.Name = "lblNumFra"
        Me.lblNumFra.Size = New System.Drawing.Size(500, 20)
        Me.lblNumFra.TabIndex = 2
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 130)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(960, 380)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgvDetalles)
        Me.TabPage1.Controls.Add(Me.ToolStrip2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(952, 354)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Detalle"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'dgvDetalles
        '
        Me.dgvDetalles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetalles.Location = New System.Drawing.Point(3, 3)
        Me.dgvDetalles.Name = "dgvDetalles"
        Me.dgvDetalles.Size = New System.Drawing.Size(910, 346)
        Me.dgvDetalles.TabIndex = 0
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDetAdd, Me.mnuDetIns, Me.mnuDetBorrarFila, Me.mnuDetEliminarFila, Me.mnuDetListProd})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(918, 3)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(29, 150)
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
        Me.mnuDetAdd.ToolTipText = "Añadir Fila"
        '
        'mnuDetIns
        '
        Me.mnuDetIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetIns.Image = My.Resources.Resources.gInst
        Me.mnuDetIns.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetIns.Name = "mnuDetIns"
        Me.mnuDetIns.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetIns.Text = "Insertar Fila"
        Me.mnuDetIns.ToolTipText = "Insertar Fila"
        '
        'mnuDetBorrarFila
        '
        Me.mnuDetBorrarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarFila.Image = My.Resources.Resources.gRowCleart
        Me.mnuDetBorrarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarFila.Name = "mnuDetBorrarFila"
        Me.mnuDetBorrarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarFila.Text = "Borrar Fila"
        Me.mnuDetBorrarFila.ToolTipText = "Borrar Fila"
        '
        'mnuDetEliminarFila
        '
        Me.mnuDetEliminarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetEliminarFila.Image = My.Resources.Resources.gDeletet
        Me.mnuDetEliminarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetEliminarFila.Name = "mnuDetEliminarFila"
        Me.mnuDetEliminarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetEliminarFila.Text = "Eliminar Fila"
        Me.mnuDetEliminarFila.ToolTipText = "Eliminar Fila"
        '
        'mnuDetListProd
        '
        Me.mnuDetListProd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetListProd.Image = My.Resources.Resources.ListBox_241
        Me.mnuDetListProd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetListProd.Name = "mnuDetListProd"
        Me.mnuDetListProd.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetListProd.Text = "Listado Productos"
        Me.mnuDetListProd.ToolTipText = "Listado Productos (F3)"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.txtFP)
        Me.TabPage2.Controls.Add(Me.btnListFP)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.txtObservCliente)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.txtObservAlbaranInt)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.txtObservAlbaranImp)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.txtObservFactura)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(952, 354)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Forma de Pago y Observaciones"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Forma de Pago :"
        '
        'txtFP
        '
        Me.txtFP.Location = New System.Drawing.Point(200, 12)
        Me.txtFP.Name = "txtFP"
        Me.txtFP.ReadOnly = True
        Me.txtFP.Size = New System.Drawing.Size(300, 20)
        Me.txtFP.TabIndex = 1
        '
        'btnListFP
        '
        Me.btnListFP.Image = My.Resources.Resources.ListBox_24
        Me.btnListFP.Location = New System.Drawing.Point(506, 9)
        Me.btnListFP.Name = "btnListFP"
        Me.btnListFP.Size = New System.Drawing.Size(30, 26)
        Me.btnListFP.TabIndex = 2
        Me.btnListFP.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Observaciones Cliente :"
        '
        'txtObservCliente
        '
        Me.txtObservCliente.Location = New System.Drawing.Point(200, 47)
        Me.txtObservCliente.MaxLength = 255
        Me.txtObservCliente.Multiline = True
        Me.txtObservCliente.Name = "txtObservCliente"
        Me.txtObservCliente.ReadOnly = True
        Me.txtObservCliente.Size = New System.Drawing.Size(600, 60)
        Me.txtObservCliente.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(134, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Observaciones Albaran :"
        '
        'txtObservAlbaranInt
        '
        Me.txtObservAlbaranInt.Location = New System.Drawing.Point(200, 117)
        Me.txtObservAlbaranInt.MaxLength = 255
        Me.txtObservAlbaranInt.Multiline = True
        Me.txtObservAlbaranInt.Name = "txtObservAlbaranInt"
        Me.txtObservAlbaranInt.Size = New System.Drawing.Size(600, 60)
        Me.txtObservAlbaranInt.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 190)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(174, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Observaciones a Imprimir Albaran :"
        '
        'txtObservAlbaranImp
        '
        Me.txtObservAlbaranImp.Location = New System.Drawing.Point(200, 187)
        Me.txtObservAlbaranImp.MaxLength = 255
        Me.txtObservAlbaranImp.Multiline = True
        Me.txtObservAlbaranImp.Name = "txtObservAlbaranImp"
        Me.txtObservAlbaranImp.Size = New System.Drawing.Size(600, 60)
        Me.txtObservAlbaranImp.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 260)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(170, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Observaciones a Imprimir Factura :"
        '
        'txtObservFactura
        '
        Me.txtObservFactura.Location = New System.Drawing.Point(200, 257)
        Me.txtObservFactura.MaxLength = 255
        Me.txtObservFactura.Multiline = True
        Me.txtObservFactura.Name = "txtObservFactura"
        Me.txtObservFactura.Size = New System.Drawing.Size(600, 60)
        Me.txtObservFactura.TabIndex = 10
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.dgvIvas)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.lblBaseImponible)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.lblIva)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.lblTotalAlb)
        Me.Panel2.Location = New System.Drawing.Point(12, 516)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(960, 120)
        Me.Panel2.TabIndex = 4
        '
        'dgvIvas
        '
        Me.dgvIvas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvIvas.Location = New System.Drawing.Point(6, 6)
        Me.dgvIvas.Name = "dgvIvas"
        Me.dgvIvas.Size = New System.Drawing.Size(420, 106)
        Me.dgvIvas.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(600, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(140, 20)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Base Imponible :"
        '
        'lblBaseImponible
        '
        Me.lblBaseImponible.Location = New System.Drawing.Point(750, 10)
        Me.lblBaseImponible.Name = "lblBaseImponible"
        Me.lblBaseImponible.Size = New System.Drawing.Size(190, 20)
        Me.lblBaseImponible.TabIndex = 2
        Me.lblBaseImponible.Text = "0"
        Me.lblBaseImponible.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(600, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(140, 20)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Iva :"
        '
        'lblIva
        '
        Me.lblIva.Location = New System.Drawing.Point(750, 40)
        Me.lblIva.Name = "lblIva"
        Me.lblIva.Size = New System.Drawing.Size(190, 20)
        Me.lblIva.TabIndex = 4
        Me.lblIva.Text = "0"
        Me.lblIva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(600, 75)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(140, 25)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Total Albaran :"
        '
        'lblTotalAlb
        '
        Me.lblTotalAlb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalAlb.Location = New System.Drawing.Point(750, 75)
        Me.lblTotalAlb.Name = "lblTotalAlb"
        Me.lblTotalAlb.Size = New System.Drawing.Size(190, 25)
        Me.lblTotalAlb.TabIndex = 6
        Me.lblTotalAlb.Text = "0"
        Me.lblTotalAlb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmFraAlbaran
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblNumFra)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmFraAlbaran"
        Me.Text = "Albaranes"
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
        Me.Panel2.ResumeLayout(False)
        CType(Me.dgvIvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuFichaAbrir As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumAlb As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFechaAlb As System.Windows.Forms.TextBox
    Friend WithEvents btnFechaAlb As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCliCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtCliNombre As System.Windows.Forms.TextBox
    Friend WithEvents btnListClientes As System.Windows.Forms.Button
    Friend WithEvents txtCliDireccion As System.Windows.Forms.TextBox
    Friend WithEvents txtCliNIF As System.Windows.Forms.TextBox
    Friend WithEvents lblNumFra As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents dgvDetalles As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuDetAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetBorrarFila As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetEliminarFila As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetListProd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFP As System.Windows.Forms.TextBox
    Friend WithEvents btnListFP As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtObservCliente As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtObservAlbaranInt As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtObservAlbaranImp As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtObservFactura As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dgvIvas As System.Windows.Forms.DataGridView
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblBaseImponible As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblIva As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblTotalAlb As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class

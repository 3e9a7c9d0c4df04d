<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraEmiFras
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
        Me.txtNumFraFin = New System.Windows.Forms.TextBox()
        Me.txtNumFraIni = New System.Windows.Forms.TextBox()
        Me.btnMostrar = New System.Windows.Forms.Button()
        Me.txtFechaFin = New System.Windows.Forms.TextBox()
        Me.pnlConfig = New System.Windows.Forms.Panel()
        Me.cmbEntrefechas = New System.Windows.Forms.ComboBox()
        Me.chkDelVtos = New System.Windows.Forms.CheckBox()
        Me.chkDelAlbaranes = New System.Windows.Forms.CheckBox()
        Me.chkSelec = New System.Windows.Forms.CheckBox()
        Me.txtFechaIni = New System.Windows.Forms.TextBox()
        Me.chkFechasFacturas = New System.Windows.Forms.CheckBox()
        Me.chkNumFacturas = New System.Windows.Forms.CheckBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.chkCliente = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblImporte = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvFacturas = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuImprimir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpListado = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImpEmitir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpEmitirImpresora = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpEmitirPdfTodas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpEmitirPdfIndividual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpEmitirFacturae = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImpSelCertificado = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEliminar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEliminarSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalirSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnGuardarList = New System.Windows.Forms.Button()
        Me.pnlConfig.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtNumFraFin
        '
        Me.txtNumFraFin.Location = New System.Drawing.Point(12, 161)
        Me.txtNumFraFin.Name = "txtNumFraFin"
        Me.txtNumFraFin.Size = New System.Drawing.Size(164, 20)
        Me.txtNumFraFin.TabIndex = 5
        '
        'txtNumFraIni
        '
        Me.txtNumFraIni.Location = New System.Drawing.Point(12, 124)
        Me.txtNumFraIni.Name = "txtNumFraIni"
        Me.txtNumFraIni.Size = New System.Drawing.Size(164, 20)
        Me.txtNumFraIni.TabIndex = 4
        '
        'btnMostrar
        '
        Me.btnMostrar.Location = New System.Drawing.Point(47, 394)
        Me.btnMostrar.Name = "btnMostrar"
        Me.btnMostrar.Size = New System.Drawing.Size(75, 23)
        Me.btnMostrar.TabIndex = 10
        Me.btnMostrar.Text = "Mostrar"
        Me.btnMostrar.UseVisualStyleBackColor = True
        '
        'txtFechaFin
        '
        Me.txtFechaFin.Location = New System.Drawing.Point(12, 305)
        Me.txtFechaFin.Name = "txtFechaFin"
        Me.txtFechaFin.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaFin.TabIndex = 8
        '
        'pnlConfig
        '
        Me.pnlConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlConfig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConfig.Controls.Add(Me.cmbEntrefechas)
        Me.pnlConfig.Controls.Add(Me.chkDelVtos)
        Me.pnlConfig.Controls.Add(Me.chkDelAlbaranes)
        Me.pnlConfig.Controls.Add(Me.chkSelec)
        Me.pnlConfig.Controls.Add(Me.txtNumFraFin)
        Me.pnlConfig.Controls.Add(Me.txtNumFraIni)
        Me.pnlConfig.Controls.Add(Me.btnMostrar)
        Me.pnlConfig.Controls.Add(Me.txtFechaFin)
        Me.pnlConfig.Controls.Add(Me.txtFechaIni)
        Me.pnlConfig.Controls.Add(Me.chkFechasFacturas)
        Me.pnlConfig.Controls.Add(Me.chkNumFacturas)
        Me.pnlConfig.Controls.Add(Me.txtCliente)
        Me.pnlConfig.Controls.Add(Me.btnListClientes)
        Me.pnlConfig.Controls.Add(Me.chkCliente)
        Me.pnlConfig.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlConfig.Location = New System.Drawing.Point(1041, 0)
        Me.pnlConfig.Name = "pnlConfig"
        Me.pnlConfig.Size = New System.Drawing.Size(193, 683)
        Me.pnlConfig.TabIndex = 0
        '
        'cmbEntrefechas
        '
        Me.cmbEntrefechas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEntrefechas.FormattingEnabled = True
        Me.cmbEntrefechas.Location = New System.Drawing.Point(12, 232)
        Me.cmbEntrefechas.Name = "cmbEntrefechas"
        Me.cmbEntrefechas.Size = New System.Drawing.Size(164, 21)
        Me.cmbEntrefechas.TabIndex = 21
        '
        'chkDelVtos
        '
        Me.chkDelVtos.AutoSize = True
        Me.chkDelVtos.Location = New System.Drawing.Point(12, 514)
        Me.chkDelVtos.Name = "chkDelVtos"
        Me.chkDelVtos.Size = New System.Drawing.Size(128, 17)
        Me.chkDelVtos.TabIndex = 12
        Me.chkDelVtos.Text = "Eliminar Vencimientos"
        Me.chkDelVtos.UseVisualStyleBackColor = True
        '
        'chkDelAlbaranes
        '
        Me.chkDelAlbaranes.AutoSize = True
        Me.chkDelAlbaranes.Location = New System.Drawing.Point(12, 478)
        Me.chkDelAlbaranes.Name = "chkDelAlbaranes"
        Me.chkDelAlbaranes.Size = New System.Drawing.Size(112, 17)
        Me.chkDelAlbaranes.TabIndex = 11
        Me.chkDelAlbaranes.Text = "Eliminar Albaranes"
        Me.chkDelAlbaranes.UseVisualStyleBackColor = True
        '
        'chkSelec
        '
        Me.chkSelec.AutoSize = True
        Me.chkSelec.Location = New System.Drawing.Point(12, 354)
        Me.chkSelec.Name = "chkSelec"
        Me.chkSelec.Size = New System.Drawing.Size(96, 17)
        Me.chkSelec.TabIndex = 9
        Me.chkSelec.Text = "Seleccionados"
        Me.chkSelec.UseVisualStyleBackColor = True
        '
        'txtFechaIni
        '
        Me.txtFechaIni.Location = New System.Drawing.Point(12, 268)
        Me.txtFechaIni.Name = "txtFechaIni"
        Me.txtFechaIni.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaIni.TabIndex = 7
        '
        'chkFechasFacturas
        '
        Me.chkFechasFacturas.AutoSize = True
        Me.chkFechasFacturas.Location = New System.Drawing.Point(12, 205)
        Me.chkFechasFacturas.Name = "chkFechasFacturas"
        Me.chkFechasFacturas.Size = New System.Drawing.Size(133, 17)
        Me.chkFechasFacturas.TabIndex = 6
        Me.chkFechasFacturas.Text = "Entre Fechas Facturas"
        Me.chkFechasFacturas.UseVisualStyleBackColor = True
        '
        'chkNumFacturas
        '
        Me.chkNumFacturas.AutoSize = True
        Me.chkNumFacturas.Location = New System.Drawing.Point(12, 101)
        Me.chkNumFacturas.Name = "chkNumFacturas"
        Me.chkNumFacturas.Size = New System.Drawing.Size(110, 17)
        Me.chkNumFacturas.TabIndex = 3
        Me.chkNumFacturas.Text = "Entre Nº Facturas"
        Me.chkNumFacturas.UseVisualStyleBackColor = True
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(12, 66)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(164, 20)
        Me.txtCliente.TabIndex = 2
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(144, 28)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 1
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'chkCliente
        '
        Me.chkCliente.AutoSize = True
        Me.chkCliente.Location = New System.Drawing.Point(12, 43)
        Me.chkCliente.Name = "chkCliente"
        Me.chkCliente.Size = New System.Drawing.Size(58, 17)
        Me.chkCliente.TabIndex = 0
        Me.chkCliente.Text = "Cliente"
        Me.chkCliente.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblImporte)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(25, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(838, 43)
        Me.Panel1.TabIndex = 3
        '
        'lblImporte
        '
        Me.lblImporte.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporte.Location = New System.Drawing.Point(455, -1)
        Me.lblImporte.Name = "lblImporte"
        Me.lblImporte.Size = New System.Drawing.Size(335, 41)
        Me.lblImporte.TabIndex = 1
        Me.lblImporte.Text = "0,00"
        Me.lblImporte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(335, 41)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Facturas :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvFacturas
        '
        Me.dgvFacturas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturas.Location = New System.Drawing.Point(25, 94)
        Me.dgvFacturas.Name = "dgvFacturas"
        Me.dgvFacturas.Size = New System.Drawing.Size(838, 475)
        Me.dgvFacturas.TabIndex = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImprimir, Me.mnuEliminar, Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1041, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuImprimir
        '
        Me.mnuImprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImpListado, Me.ToolStripSeparator1, Me.mnuImpEmitir, Me.mnuImpEmitirImpresora, Me.mnuImpEmitirPdfTodas, Me.mnuImpEmitirPdfIndividual, Me.mnuImpEmitirFacturae, Me.ToolStripSeparator2, Me.mnuImpSelCertificado})
        Me.mnuImprimir.Name = "mnuImprimir"
        Me.mnuImprimir.Size = New System.Drawing.Size(65, 20)
        Me.mnuImprimir.Text = "Imprimir"
        '
        'mnuImpListado
        '
        Me.mnuImpListado.Name = "mnuImpListado"
        Me.mnuImpListado.Size = New System.Drawing.Size(260, 22)
        Me.mnuImpListado.Text = "Impr. Listado"
        Me.mnuImpListado.ToolTipText = "Imprimir Listado de Facturas Seleccionadas"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(257, 6)
        '
        'mnuImpEmitir
        '
        Me.mnuImpEmitir.Name = "mnuImpEmitir"
        Me.mnuImpEmitir.Size = New System.Drawing.Size(260, 22)
        Me.mnuImpEmitir.Text = "Emitir Facturas Sel. - Pantalla"
        Me.mnuImpEmitir.ToolTipText = "Emitir las Facturas Seleccionadas mostrandolas en Pantalla."
        '
        'mnuImpEmitirImpresora
        '
        Me.mnuImpEmitirImpresora.Name = "mnuImpEmitirImpresora"
        Me.mnuImpEmitirImpresora.Size = New System.Drawing.Size(260, 22)
        Me.mnuImpEmitirImpresora.Text = "Emitir Facturas Sel. - Impresora"
        Me.mnuImpEmitirImpresora.ToolTipText = "Emitir las Facturas Seleccionadas directamente a Impresora."
        '
        'mnuImpEmitirPdfTodas
        '
        Me.mnuImpEmitirPdfTodas.Name = "mnuImpEmitirPdfTodas"
        Me.mnuImpEmitirPdfTodas.Size = New System.Drawing.Size(260, 22)
        Me.mnuImpEmitirPdfTodas.Text = "Emitir Facturas Sel. - PDF Todas"
        Me.mnuImpEmitirPdfTodas.ToolTipText = "Emitir todas las Facturas seleccionadas en un solo Arcivo PDF"
        '
        'mnuImpEmitirPdfIndividual
        '
        Me.mnuImpEmitirPdfIndividual.Name = "mnuImpEmitirPdfIndividual"
        Me.mnuImpEmitirPdfIndividual.Size = New System.Drawing.Size(260, 22)
        Me.mnuImpEmitirPdfIndividual.Text = "Emitir Facturas Sel. - PDF Individual"
        Me.mnuImpEmitirPdfIndividual.ToolTipText = "Emitir las Facturas seleccionadas en archivos PDF individuales"
        '
        'mnuImpEmitirFacturae
        '
        Me.mnuImpEmitirFacturae.Name = "mnuImpEmitirFacturae"
        Me.mnuImpEmitirFacturae.Size = New System.Drawing.Size(260, 22)
        Me.mnuImpEmitirFacturae.Text = "Emitir Facturas Sel. - Facturae"
        Me.mnuImpEmitirFacturae.ToolTipText = "Emitir las Facturas seleccionadas en Formato Factura Electronica"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(257, 6)
        '
        'mnuImpSelCertificado
        '
        Me.mnuImpSelCertificado.Name = "mnuImpSelCertificado"
        Me.mnuImpSelCertificado.Size = New System.Drawing.Size(260, 22)
        Me.mnuImpSelCertificado.Text = "Seleccionar Certificado"
        Me.mnuImpSelCertificado.ToolTipText = "Seleccionar un Certificado con el que Firmar las Facturas"
        '
        'mnuEliminar
        '
        Me.mnuEliminar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEliminarSel})
        Me.mnuEliminar.Name = "mnuEliminar"
        Me.mnuEliminar.Size = New System.Drawing.Size(62, 20)
        Me.mnuEliminar.Text = "Eliminar"
        '
        'mnuEliminarSel
        '
        Me.mnuEliminarSel.Name = "mnuEliminarSel"
        Me.mnuEliminarSel.Size = New System.Drawing.Size(185, 22)
        Me.mnuEliminarSel.Text = "Eliminar Facturas Sel."
        Me.mnuEliminarSel.ToolTipText = "Eliminar las Facturas Seleccionadas."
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
        'btnGuardarList
        '
        Me.btnGuardarList.Image = My.Resources.Resources.grabarN_24t
        Me.btnGuardarList.Location = New System.Drawing.Point(889, 94)
        Me.btnGuardarList.Name = "btnGuardarList"
        Me.btnGuardarList.Size = New System.Drawing.Size(32, 32)
        Me.btnGuardarList.TabIndex = 23
        Me.btnGuardarList.UseVisualStyleBackColor = True
        '
        'frmFraEmiFras
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.btnGuardarList)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.pnlConfig)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dgvFacturas)
        Me.Name = "frmFraEmiFras"
        Me.Text = "Emitir Facturas."
        Me.pnlConfig.ResumeLayout(False)
        Me.pnlConfig.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtNumFraFin As System.Windows.Forms.TextBox
    Friend WithEvents txtNumFraIni As System.Windows.Forms.TextBox
    Friend WithEvents btnMostrar As System.Windows.Forms.Button
    Friend WithEvents txtFechaFin As System.Windows.Forms.TextBox
    Friend WithEvents pnlConfig As System.Windows.Forms.Panel
    Friend WithEvents txtFechaIni As System.Windows.Forms.TextBox
    Friend WithEvents chkFechasFacturas As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumFacturas As System.Windows.Forms.CheckBox
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents btnListClientes As System.Windows.Forms.Button
    Friend WithEvents chkCliente As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblImporte As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvFacturas As System.Windows.Forms.DataGridView
    Friend WithEvents chkSelec As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuImprimir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpListado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpEmitir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEliminar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEliminarSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalirSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkDelVtos As System.Windows.Forms.CheckBox
    Friend WithEvents chkDelAlbaranes As System.Windows.Forms.CheckBox
    Friend WithEvents btnGuardarList As System.Windows.Forms.Button
    Friend WithEvents cmbEntrefechas As System.Windows.Forms.ComboBox
    Friend WithEvents mnuImpEmitirImpresora As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpEmitirPdfTodas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpEmitirPdfIndividual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpEmitirFacturae As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImpSelCertificado As System.Windows.Forms.ToolStripMenuItem
End Class

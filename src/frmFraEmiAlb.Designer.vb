<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraEmiAlb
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
        Me.chkNumFacturas = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblImporte = New System.Windows.Forms.Label()
        Me.txtFechaIni = New System.Windows.Forms.TextBox()
        Me.chkFechasFacturas = New System.Windows.Forms.CheckBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.mnuImpListado = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtNumFraIni = New System.Windows.Forms.TextBox()
        Me.dgvFacturas = New System.Windows.Forms.DataGridView()
        Me.txtNumFraFin = New System.Windows.Forms.TextBox()
        Me.btnMostrar = New System.Windows.Forms.Button()
        Me.txtFechaFin = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuImprimir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpEmitir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEliminar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEliminarSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalirSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlConfig = New System.Windows.Forms.Panel()
        Me.chkSelec = New System.Windows.Forms.CheckBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.chkCliente = New System.Windows.Forms.CheckBox()
        Me.btnGuardarList = New System.Windows.Forms.Button()
        Me.cmbEntrefechas = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.pnlConfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkNumFacturas
        '
        Me.chkNumFacturas.AutoSize = True
        Me.chkNumFacturas.Location = New System.Drawing.Point(14, 90)
        Me.chkNumFacturas.Name = "chkNumFacturas"
        Me.chkNumFacturas.Size = New System.Drawing.Size(116, 17)
        Me.chkNumFacturas.TabIndex = 3
        Me.chkNumFacturas.Text = "Entre Nº Albaranes"
        Me.chkNumFacturas.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(335, 41)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Albaranes :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'txtFechaIni
        '
        Me.txtFechaIni.Location = New System.Drawing.Point(14, 252)
        Me.txtFechaIni.Name = "txtFechaIni"
        Me.txtFechaIni.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaIni.TabIndex = 7
        '
        'chkFechasFacturas
        '
        Me.chkFechasFacturas.AutoSize = True
        Me.chkFechasFacturas.Location = New System.Drawing.Point(14, 194)
        Me.chkFechasFacturas.Name = "chkFechasFacturas"
        Me.chkFechasFacturas.Size = New System.Drawing.Size(139, 17)
        Me.chkFechasFacturas.TabIndex = 6
        Me.chkFechasFacturas.Text = "Entre Fechas Albaranes"
        Me.chkFechasFacturas.UseVisualStyleBackColor = True
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(14, 55)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(164, 20)
        Me.txtCliente.TabIndex = 2
        '
        'mnuImpListado
        '
        Me.mnuImpListado.Name = "mnuImpListado"
        Me.mnuImpListado.Size = New System.Drawing.Size(181, 22)
        Me.mnuImpListado.Text = "Impr. Listado"
        Me.mnuImpListado.ToolTipText = "Imprimir Listado de Albaranes Seleccionados"
        '
        'txtNumFraIni
        '
        Me.txtNumFraIni.Location = New System.Drawing.Point(14, 113)
        Me.txtNumFraIni.Name = "txtNumFraIni"
        Me.txtNumFraIni.Size = New System.Drawing.Size(164, 20)
        Me.txtNumFraIni.TabIndex = 4
        '
        'dgvFacturas
        '
        Me.dgvFacturas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturas.Location = New System.Drawing.Point(25, 94)
        Me.dgvFacturas.Name = "dgvFacturas"
        Me.dgvFacturas.Size = New System.Drawing.Size(838, 475)
        Me.dgvFacturas.TabIndex = 1
        '
        'txtNumFraFin
        '
        Me.txtNumFraFin.Location = New System.Drawing.Point(14, 150)
        Me.txtNumFraFin.Name = "txtNumFraFin"
        Me.txtNumFraFin.Size = New System.Drawing.Size(164, 20)
        Me.txtNumFraFin.TabIndex = 5
        '
        'btnMostrar
        '
        Me.btnMostrar.Location = New System.Drawing.Point(47, 378)
        Me.btnMostrar.Name = "btnMostrar"
        Me.btnMostrar.Size = New System.Drawing.Size(75, 23)
        Me.btnMostrar.TabIndex = 10
        Me.btnMostrar.Text = "Mostrar"
        Me.btnMostrar.UseVisualStyleBackColor = True
        '
        'txtFechaFin
        '
        Me.txtFechaFin.Location = New System.Drawing.Point(14, 289)
        Me.txtFechaFin.Name = "txtFechaFin"
        Me.txtFechaFin.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaFin.TabIndex = 8
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImprimir, Me.mnuEliminar, Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1234, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuImprimir
        '
        Me.mnuImprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImpListado, Me.mnuImpEmitir})
        Me.mnuImprimir.Name = "mnuImprimir"
        Me.mnuImprimir.Size = New System.Drawing.Size(65, 20)
        Me.mnuImprimir.Text = "Imprimir"
        '
        'mnuImpEmitir
        '
        Me.mnuImpEmitir.Name = "mnuImpEmitir"
        Me.mnuImpEmitir.Size = New System.Drawing.Size(181, 22)
        Me.mnuImpEmitir.Text = "Emitir Albaranes Sel."
        Me.mnuImpEmitir.ToolTipText = "Emitir Albaranes Seleccionados"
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
        Me.mnuEliminarSel.Size = New System.Drawing.Size(193, 22)
        Me.mnuEliminarSel.Text = "Eliminar Albaranes Sel."
        Me.mnuEliminarSel.ToolTipText = "Eliminar los Albaranes Seleccionados."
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
        Me.pnlConfig.Controls.Add(Me.cmbEntrefechas)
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
        Me.pnlConfig.Location = New System.Drawing.Point(1041, 24)
        Me.pnlConfig.Name = "pnlConfig"
        Me.pnlConfig.Size = New System.Drawing.Size(193, 659)
        Me.pnlConfig.TabIndex = 0
        '
        'chkSelec
        '
        Me.chkSelec.AutoSize = True
        Me.chkSelec.Location = New System.Drawing.Point(14, 333)
        Me.chkSelec.Name = "chkSelec"
        Me.chkSelec.Size = New System.Drawing.Size(96, 17)
        Me.chkSelec.TabIndex = 9
        Me.chkSelec.Text = "Seleccionados"
        Me.chkSelec.UseVisualStyleBackColor = True
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = Global.MDIFra.My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(146, 17)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 1
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'chkCliente
        '
        Me.chkCliente.AutoSize = True
        Me.chkCliente.Location = New System.Drawing.Point(14, 32)
        Me.chkCliente.Name = "chkCliente"
        Me.chkCliente.Size = New System.Drawing.Size(58, 17)
        Me.chkCliente.TabIndex = 0
        Me.chkCliente.Text = "Cliente"
        Me.chkCliente.UseVisualStyleBackColor = True
        '
        'btnGuardarList
        '
        Me.btnGuardarList.Image = Global.MDIFra.My.Resources.Resources.grabarN_24t
        Me.btnGuardarList.Location = New System.Drawing.Point(891, 333)
        Me.btnGuardarList.Name = "btnGuardarList"
        Me.btnGuardarList.Size = New System.Drawing.Size(32, 32)
        Me.btnGuardarList.TabIndex = 22
        Me.btnGuardarList.UseVisualStyleBackColor = True
        '
        'cmbEntrefechas
        '
        Me.cmbEntrefechas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEntrefechas.FormattingEnabled = True
        Me.cmbEntrefechas.Location = New System.Drawing.Point(14, 217)
        Me.cmbEntrefechas.Name = "cmbEntrefechas"
        Me.cmbEntrefechas.Size = New System.Drawing.Size(164, 21)
        Me.cmbEntrefechas.TabIndex = 21
        '
        'frmFraEmiAlb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.btnGuardarList)
        Me.Controls.Add(Me.pnlConfig)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dgvFacturas)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "frmFraEmiAlb"
        Me.Text = "Emitir Albaranes."
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.pnlConfig.ResumeLayout(False)
        Me.pnlConfig.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkNumFacturas As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblImporte As System.Windows.Forms.Label
    Friend WithEvents txtFechaIni As System.Windows.Forms.TextBox
    Friend WithEvents chkFechasFacturas As System.Windows.Forms.CheckBox
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents mnuImpListado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtNumFraIni As System.Windows.Forms.TextBox
    Friend WithEvents dgvFacturas As System.Windows.Forms.DataGridView
    Friend WithEvents txtNumFraFin As System.Windows.Forms.TextBox
    Friend WithEvents btnMostrar As System.Windows.Forms.Button
    Friend WithEvents txtFechaFin As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuImprimir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalirSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlConfig As System.Windows.Forms.Panel
    Friend WithEvents btnListClientes As System.Windows.Forms.Button
    Friend WithEvents chkCliente As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelec As System.Windows.Forms.CheckBox
    Friend WithEvents mnuEliminar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEliminarSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpEmitir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGuardarList As System.Windows.Forms.Button
    Friend WithEvents cmbEntrefechas As System.Windows.Forms.ComboBox
End Class

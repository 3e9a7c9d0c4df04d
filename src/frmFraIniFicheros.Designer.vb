<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraIniFicheros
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
        Me.grpEmpresa = New System.Windows.Forms.GroupBox()
        Me.chkInmovilizado = New System.Windows.Forms.CheckBox()
        Me.chkCampañas = New System.Windows.Forms.CheckBox()
        Me.chkFamilias = New System.Windows.Forms.CheckBox()
        Me.chkProductos = New System.Windows.Forms.CheckBox()
        Me.chkProveedores = New System.Windows.Forms.CheckBox()
        Me.chkClientes = New System.Windows.Forms.CheckBox()
        Me.chkLibIngresos = New System.Windows.Forms.CheckBox()
        Me.chkCuentasGastos = New System.Windows.Forms.CheckBox()
        Me.chkCuentasIngresos = New System.Windows.Forms.CheckBox()
        Me.chkLibGastos = New System.Windows.Forms.CheckBox()
        Me.chkRecibos = New System.Windows.Forms.CheckBox()
        Me.btnBorrarFTemporales = New System.Windows.Forms.Button()
        Me.btnBorrarFGenerales = New System.Windows.Forms.Button()
        Me.btnBorrarFEmpresa = New System.Windows.Forms.Button()
        Me.chkFacturas = New System.Windows.Forms.CheckBox()
        Me.chkAlbaranes = New System.Windows.Forms.CheckBox()
        Me.grpTemporales = New System.Windows.Forms.GroupBox()
        Me.chkTiposIva = New System.Windows.Forms.CheckBox()
        Me.btnSalir = New System.Windows.Forms.Button()
        Me.chkFP = New System.Windows.Forms.CheckBox()
        Me.grpBase = New System.Windows.Forms.GroupBox()
        Me.grpEmpresa.SuspendLayout
        Me.grpTemporales.SuspendLayout
        Me.grpBase.SuspendLayout
        Me.SuspendLayout
        '
        'grpEmpresa
        '
        Me.grpEmpresa.Controls.Add(Me.chkInmovilizado)
        Me.grpEmpresa.Controls.Add(Me.chkCampañas)
        Me.grpEmpresa.Controls.Add(Me.chkFamilias)
        Me.grpEmpresa.Controls.Add(Me.chkProductos)
        Me.grpEmpresa.Controls.Add(Me.chkProveedores)
        Me.grpEmpresa.Controls.Add(Me.chkClientes)
        Me.grpEmpresa.Location = New System.Drawing.Point(306, 26)
        Me.grpEmpresa.Name = "grpEmpresa"
        Me.grpEmpresa.Size = New System.Drawing.Size(225, 294)
        Me.grpEmpresa.TabIndex = 7
        Me.grpEmpresa.TabStop = false
        Me.grpEmpresa.Text = "Ficheros Empresa"
        '
        'chkInmovilizado
        '
        Me.chkInmovilizado.AutoSize = true
        Me.chkInmovilizado.Location = New System.Drawing.Point(44, 245)
        Me.chkInmovilizado.Name = "chkInmovilizado"
        Me.chkInmovilizado.Size = New System.Drawing.Size(84, 17)
        Me.chkInmovilizado.TabIndex = 5
        Me.chkInmovilizado.Text = "Inmovilizado"
        Me.chkInmovilizado.UseVisualStyleBackColor = true
        '
        'chkCampañas
        '
        Me.chkCampañas.AutoSize = true
        Me.chkCampañas.Location = New System.Drawing.Point(44, 205)
        Me.chkCampañas.Name = "chkCampañas"
        Me.chkCampañas.Size = New System.Drawing.Size(76, 17)
        Me.chkCampañas.TabIndex = 4
        Me.chkCampañas.Text = "Campañas"
        Me.chkCampañas.UseVisualStyleBackColor = true
        '
        'chkFamilias
        '
        Me.chkFamilias.AutoSize = true
        Me.chkFamilias.Location = New System.Drawing.Point(44, 165)
        Me.chkFamilias.Name = "chkFamilias"
        Me.chkFamilias.Size = New System.Drawing.Size(63, 17)
        Me.chkFamilias.TabIndex = 3
        Me.chkFamilias.Text = "Familias"
        Me.chkFamilias.UseVisualStyleBackColor = true
        '
        'chkProductos
        '
        Me.chkProductos.AutoSize = true
        Me.chkProductos.Location = New System.Drawing.Point(44, 125)
        Me.chkProductos.Name = "chkProductos"
        Me.chkProductos.Size = New System.Drawing.Size(74, 17)
        Me.chkProductos.TabIndex = 2
        Me.chkProductos.Text = "Productos"
        Me.chkProductos.UseVisualStyleBackColor = true
        '
        'chkProveedores
        '
        Me.chkProveedores.AutoSize = true
        Me.chkProveedores.Location = New System.Drawing.Point(44, 85)
        Me.chkProveedores.Name = "chkProveedores"
        Me.chkProveedores.Size = New System.Drawing.Size(86, 17)
        Me.chkProveedores.TabIndex = 1
        Me.chkProveedores.Text = "Proveedores"
        Me.chkProveedores.UseVisualStyleBackColor = true
        '
        'chkClientes
        '
        Me.chkClientes.AutoSize = true
        Me.chkClientes.Location = New System.Drawing.Point(44, 45)
        Me.chkClientes.Name = "chkClientes"
        Me.chkClientes.Size = New System.Drawing.Size(63, 17)
        Me.chkClientes.TabIndex = 0
        Me.chkClientes.Text = "Clientes"
        Me.chkClientes.UseVisualStyleBackColor = true
        '
        'chkLibIngresos
        '
        Me.chkLibIngresos.AutoSize = true
        Me.chkLibIngresos.Location = New System.Drawing.Point(44, 165)
        Me.chkLibIngresos.Name = "chkLibIngresos"
        Me.chkLibIngresos.Size = New System.Drawing.Size(107, 17)
        Me.chkLibIngresos.TabIndex = 4
        Me.chkLibIngresos.Text = "Libro de Ingresos"
        Me.chkLibIngresos.UseVisualStyleBackColor = true
        '
        'chkCuentasGastos
        '
        Me.chkCuentasGastos.AutoSize = true
        Me.chkCuentasGastos.Location = New System.Drawing.Point(44, 165)
        Me.chkCuentasGastos.Name = "chkCuentasGastos"
        Me.chkCuentasGastos.Size = New System.Drawing.Size(116, 17)
        Me.chkCuentasGastos.TabIndex = 3
        Me.chkCuentasGastos.Text = "Cuentas de Gastos"
        Me.chkCuentasGastos.UseVisualStyleBackColor = true
        '
        'chkCuentasIngresos
        '
        Me.chkCuentasIngresos.AutoSize = true
        Me.chkCuentasIngresos.Location = New System.Drawing.Point(44, 125)
        Me.chkCuentasIngresos.Name = "chkCuentasIngresos"
        Me.chkCuentasIngresos.Size = New System.Drawing.Size(123, 17)
        Me.chkCuentasIngresos.TabIndex = 2
        Me.chkCuentasIngresos.Text = "Cuentas de Ingresos"
        Me.chkCuentasIngresos.UseVisualStyleBackColor = true
        '
        'chkLibGastos
        '
        Me.chkLibGastos.AutoSize = true
        Me.chkLibGastos.Location = New System.Drawing.Point(44, 205)
        Me.chkLibGastos.Name = "chkLibGastos"
        Me.chkLibGastos.Size = New System.Drawing.Size(100, 17)
        Me.chkLibGastos.TabIndex = 5
        Me.chkLibGastos.Text = "Libro de Gastos"
        Me.chkLibGastos.UseVisualStyleBackColor = true
        '
        'chkRecibos
        '
        Me.chkRecibos.AutoSize = true
        Me.chkRecibos.Location = New System.Drawing.Point(44, 125)
        Me.chkRecibos.Name = "chkRecibos"
        Me.chkRecibos.Size = New System.Drawing.Size(65, 17)
        Me.chkRecibos.TabIndex = 3
        Me.chkRecibos.Text = "Recibos"
        Me.chkRecibos.UseVisualStyleBackColor = true
        '
        'btnBorrarFTemporales
        '
        Me.btnBorrarFTemporales.Location = New System.Drawing.Point(577, 351)
        Me.btnBorrarFTemporales.Name = "btnBorrarFTemporales"
        Me.btnBorrarFTemporales.Size = New System.Drawing.Size(225, 23)
        Me.btnBorrarFTemporales.TabIndex = 12
        Me.btnBorrarFTemporales.Text = "Borrar Ficheros Temporales"
        Me.btnBorrarFTemporales.UseVisualStyleBackColor = true
        '
        'btnBorrarFGenerales
        '
        Me.btnBorrarFGenerales.Location = New System.Drawing.Point(33, 351)
        Me.btnBorrarFGenerales.Name = "btnBorrarFGenerales"
        Me.btnBorrarFGenerales.Size = New System.Drawing.Size(225, 23)
        Me.btnBorrarFGenerales.TabIndex = 10
        Me.btnBorrarFGenerales.Text = "Borrar Ficheros Generales"
        Me.btnBorrarFGenerales.UseVisualStyleBackColor = true
        '
        'btnBorrarFEmpresa
        '
        Me.btnBorrarFEmpresa.Location = New System.Drawing.Point(306, 351)
        Me.btnBorrarFEmpresa.Name = "btnBorrarFEmpresa"
        Me.btnBorrarFEmpresa.Size = New System.Drawing.Size(225, 23)
        Me.btnBorrarFEmpresa.TabIndex = 11
        Me.btnBorrarFEmpresa.Text = "Borrar Ficheros Empresa"
        Me.btnBorrarFEmpresa.UseVisualStyleBackColor = true
        '
        'chkFacturas
        '
        Me.chkFacturas.AutoSize = true
        Me.chkFacturas.Location = New System.Drawing.Point(44, 85)
        Me.chkFacturas.Name = "chkFacturas"
        Me.chkFacturas.Size = New System.Drawing.Size(67, 17)
        Me.chkFacturas.TabIndex = 2
        Me.chkFacturas.Text = "Facturas"
        Me.chkFacturas.UseVisualStyleBackColor = true
        '
        'chkAlbaranes
        '
        Me.chkAlbaranes.AutoSize = true
        Me.chkAlbaranes.Location = New System.Drawing.Point(44, 45)
        Me.chkAlbaranes.Name = "chkAlbaranes"
        Me.chkAlbaranes.Size = New System.Drawing.Size(73, 17)
        Me.chkAlbaranes.TabIndex = 1
        Me.chkAlbaranes.Text = "Albaranes"
        Me.chkAlbaranes.UseVisualStyleBackColor = true
        '
        'grpTemporales
        '
        Me.grpTemporales.Controls.Add(Me.chkLibGastos)
        Me.grpTemporales.Controls.Add(Me.chkLibIngresos)
        Me.grpTemporales.Controls.Add(Me.chkRecibos)
        Me.grpTemporales.Controls.Add(Me.chkFacturas)
        Me.grpTemporales.Controls.Add(Me.chkAlbaranes)
        Me.grpTemporales.Location = New System.Drawing.Point(577, 26)
        Me.grpTemporales.Name = "grpTemporales"
        Me.grpTemporales.Size = New System.Drawing.Size(225, 294)
        Me.grpTemporales.TabIndex = 9
        Me.grpTemporales.TabStop = false
        Me.grpTemporales.Text = "Ficheros Temporales"
        '
        'chkTiposIva
        '
        Me.chkTiposIva.AutoSize = true
        Me.chkTiposIva.Location = New System.Drawing.Point(44, 45)
        Me.chkTiposIva.Name = "chkTiposIva"
        Me.chkTiposIva.Size = New System.Drawing.Size(85, 17)
        Me.chkTiposIva.TabIndex = 0
        Me.chkTiposIva.Text = "Tipos de Iva"
        Me.chkTiposIva.UseVisualStyleBackColor = true
        '
        'btnSalir
        '
        Me.btnSalir.Location = New System.Drawing.Point(760, 407)
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(75, 23)
        Me.btnSalir.TabIndex = 13
        Me.btnSalir.Text = "Salir"
        Me.btnSalir.UseVisualStyleBackColor = true
        '
        'chkFP
        '
        Me.chkFP.AutoSize = true
        Me.chkFP.Location = New System.Drawing.Point(44, 85)
        Me.chkFP.Name = "chkFP"
        Me.chkFP.Size = New System.Drawing.Size(103, 17)
        Me.chkFP.TabIndex = 1
        Me.chkFP.Text = "Formas de Pago"
        Me.chkFP.UseVisualStyleBackColor = true
        '
        'grpBase
        '
        Me.grpBase.Controls.Add(Me.chkCuentasGastos)
        Me.grpBase.Controls.Add(Me.chkCuentasIngresos)
        Me.grpBase.Controls.Add(Me.chkFP)
        Me.grpBase.Controls.Add(Me.chkTiposIva)
        Me.grpBase.Location = New System.Drawing.Point(33, 26)
        Me.grpBase.Name = "grpBase"
        Me.grpBase.Size = New System.Drawing.Size(225, 294)
        Me.grpBase.TabIndex = 8
        Me.grpBase.TabStop = false
        Me.grpBase.Text = "Ficheros Generales"
        '
        'frmFraIniFicheros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(851, 456)
        Me.Controls.Add(Me.grpEmpresa)
        Me.Controls.Add(Me.btnBorrarFTemporales)
        Me.Controls.Add(Me.btnBorrarFGenerales)
        Me.Controls.Add(Me.btnBorrarFEmpresa)
        Me.Controls.Add(Me.grpTemporales)
        Me.Controls.Add(Me.btnSalir)
        Me.Controls.Add(Me.grpBase)
        Me.Name = "frmFraIniFicheros"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inicializar Ficheros"
        Me.grpEmpresa.ResumeLayout(false)
        Me.grpEmpresa.PerformLayout
        Me.grpTemporales.ResumeLayout(false)
        Me.grpTemporales.PerformLayout
        Me.grpBase.ResumeLayout(false)
        Me.grpBase.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents grpEmpresa As System.Windows.Forms.GroupBox
    Friend WithEvents chkInmovilizado As System.Windows.Forms.CheckBox
    Friend WithEvents chkCampañas As System.Windows.Forms.CheckBox
    Friend WithEvents chkFamilias As System.Windows.Forms.CheckBox
    Friend WithEvents chkProductos As System.Windows.Forms.CheckBox
    Friend WithEvents chkProveedores As System.Windows.Forms.CheckBox
    Friend WithEvents chkClientes As System.Windows.Forms.CheckBox
    Friend WithEvents chkLibIngresos As System.Windows.Forms.CheckBox
    Friend WithEvents chkCuentasGastos As System.Windows.Forms.CheckBox
    Friend WithEvents chkCuentasIngresos As System.Windows.Forms.CheckBox
    Friend WithEvents chkLibGastos As System.Windows.Forms.CheckBox
    Friend WithEvents chkRecibos As System.Windows.Forms.CheckBox
    Friend WithEvents btnBorrarFTemporales As System.Windows.Forms.Button
    Friend WithEvents btnBorrarFGenerales As System.Windows.Forms.Button
    Friend WithEvents btnBorrarFEmpresa As System.Windows.Forms.Button
    Friend WithEvents chkFacturas As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlbaranes As System.Windows.Forms.CheckBox
    Friend WithEvents grpTemporales As System.Windows.Forms.GroupBox
    Friend WithEvents chkTiposIva As System.Windows.Forms.CheckBox
    Friend WithEvents btnSalir As System.Windows.Forms.Button
    Friend WithEvents chkFP As System.Windows.Forms.CheckBox
    Friend WithEvents grpBase As System.Windows.Forms.GroupBox
End Class

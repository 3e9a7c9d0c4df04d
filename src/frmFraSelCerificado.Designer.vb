<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraSelCerificado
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
        Me.btnCertificados = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCertContraseña = New System.Windows.Forms.TextBox()
        Me.txtCertNombre = New System.Windows.Forms.TextBox()
        Me.rdbSelector2 = New System.Windows.Forms.RadioButton()
        Me.rdbSelector1 = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.lblCertificado = New System.Windows.Forms.Label()
        Me.chkBuscarCertFNMT = New System.Windows.Forms.CheckBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnBorrar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCertificados
        '
        Me.btnCertificados.Image = My.Resources.Resources.abrirN_24t
        Me.btnCertificados.Location = New System.Drawing.Point(385, 109)
        Me.btnCertificados.Name = "btnCertificados"
        Me.btnCertificados.Size = New System.Drawing.Size(32, 32)
        Me.btnCertificados.TabIndex = 3
        Me.btnCertificados.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(494, 247)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Contraseña"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(69, 247)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(111, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Archivo de Certificado"
        '
        'txtCertContraseña
        '
        Me.txtCertContraseña.Location = New System.Drawing.Point(497, 266)
        Me.txtCertContraseña.Name = "txtCertContraseña"
        Me.txtCertContraseña.Size = New System.Drawing.Size(165, 20)
        Me.txtCertContraseña.TabIndex = 5
        '
        'txtCertNombre
        '
        Me.txtCertNombre.Location = New System.Drawing.Point(72, 266)
        Me.txtCertNombre.Name = "txtCertNombre"
        Me.txtCertNombre.ReadOnly = True
        Me.txtCertNombre.Size = New System.Drawing.Size(391, 20)
        Me.txtCertNombre.TabIndex = 4
        '
        'rdbSelector2
        '
        Me.rdbSelector2.AutoSize = True
        Me.rdbSelector2.Location = New System.Drawing.Point(50, 209)
        Me.rdbSelector2.Name = "rdbSelector2"
        Me.rdbSelector2.Size = New System.Drawing.Size(324, 17)
        Me.rdbSelector2.TabIndex = 1
        Me.rdbSelector2.Text = "Seleccione un Certificado de un archivo (.pfx) en su disco duro."
        Me.rdbSelector2.UseVisualStyleBackColor = True
        '
        'rdbSelector1
        '
        Me.rdbSelector1.AutoSize = True
        Me.rdbSelector1.Checked = True
        Me.rdbSelector1.Location = New System.Drawing.Point(50, 85)
        Me.rdbSelector1.Name = "rdbSelector1"
        Me.rdbSelector1.Size = New System.Drawing.Size(199, 17)
        Me.rdbSelector1.TabIndex = 0
        Me.rdbSelector1.TabStop = True
        Me.rdbSelector1.Text = "Selector de Certificados de Windows"
        Me.rdbSelector1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Maroon
        Me.Label2.Location = New System.Drawing.Point(171, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(369, 20)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Seleccione un Certificado para Firmar las Facturas."
        '
        'btnAceptar
        '
        Me.btnAceptar.Location = New System.Drawing.Point(542, 326)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(120, 40)
        Me.btnAceptar.TabIndex = 8
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'lblCertificado
        '
        Me.lblCertificado.AutoSize = True
        Me.lblCertificado.Location = New System.Drawing.Point(69, 170)
        Me.lblCertificado.Name = "lblCertificado"
        Me.lblCertificado.Size = New System.Drawing.Size(163, 13)
        Me.lblCertificado.TabIndex = 10
        Me.lblCertificado.Text = "No hay Certificado seleccionado."
        '
        'chkBuscarCertFNMT
        '
        Me.chkBuscarCertFNMT.AutoSize = True
        Me.chkBuscarCertFNMT.Checked = True
        Me.chkBuscarCertFNMT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBuscarCertFNMT.Location = New System.Drawing.Point(72, 118)
        Me.chkBuscarCertFNMT.Name = "chkBuscarCertFNMT"
        Me.chkBuscarCertFNMT.Size = New System.Drawing.Size(114, 17)
        Me.chkBuscarCertFNMT.TabIndex = 2
        Me.chkBuscarCertFNMT.Text = "Certificados FNMT"
        Me.chkBuscarCertFNMT.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(90, 326)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(120, 40)
        Me.btnCancelar.TabIndex = 7
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnBorrar
        '
        Me.btnBorrar.Image = My.Resources.Resources.gCleart
        Me.btnBorrar.Location = New System.Drawing.Point(710, 259)
        Me.btnBorrar.Name = "btnBorrar"
        Me.btnBorrar.Size = New System.Drawing.Size(32, 32)
        Me.btnBorrar.TabIndex = 6
        Me.btnBorrar.UseVisualStyleBackColor = True
        '
        'frmFraSelCerificado
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 395)
        Me.Controls.Add(Me.btnBorrar)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.chkBuscarCertFNMT)
        Me.Controls.Add(Me.lblCertificado)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.btnCertificados)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCertContraseña)
        Me.Controls.Add(Me.txtCertNombre)
        Me.Controls.Add(Me.rdbSelector2)
        Me.Controls.Add(Me.rdbSelector1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "frmFraSelCerificado"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleccione un Certificado"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCertificados As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCertContraseña As System.Windows.Forms.TextBox
    Friend WithEvents txtCertNombre As System.Windows.Forms.TextBox
    Friend WithEvents rdbSelector2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSelector1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents lblCertificado As System.Windows.Forms.Label
    Friend WithEvents chkBuscarCertFNMT As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnBorrar As System.Windows.Forms.Button
End Class

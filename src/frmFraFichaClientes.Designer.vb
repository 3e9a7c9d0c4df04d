<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraFichaClientes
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
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.pnlFind = New System.Windows.Forms.Panel()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.chkCliAsJuridica = New System.Windows.Forms.CheckBox()
        Me.txtApellido2 = New System.Windows.Forms.TextBox()
        Me.lblApellido2 = New System.Windows.Forms.Label()
        Me.txtApellido1 = New System.Windows.Forms.TextBox()
        Me.lblApellido1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNIF = New System.Windows.Forms.TextBox()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.txtCodigo = New System.Windows.Forms.TextBox()
        Me.lblNombre = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.txtProvincia = New System.Windows.Forms.TextBox()
        Me.txtCodPostal = New System.Windows.Forms.TextBox()
        Me.txtPoblacion = New System.Windows.Forms.TextBox()
        Me.txtDireccion = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtFax = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtTelefono = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtWWW = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnMandatoRef = New System.Windows.Forms.Button()
        Me.txtMandatoFecha = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtMandatoRef = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtIBAN = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtBIC = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtBanco = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnListFP = New System.Windows.Forms.Button()
        Me.txtFP = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnListRegIva = New System.Windows.Forms.Button()
        Me.txtRegIva = New System.Windows.Forms.TextBox()
        Me.chkImpAlbValorado = New System.Windows.Forms.CheckBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtObservCliFra = New System.Windows.Forms.TextBox()
        Me.txtObservCliAlb = New System.Windows.Forms.TextBox()
        Me.txtObservCliInt = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtFicha = New System.Windows.Forms.TextBox()
        Me.mnuFichaInicio = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAnterior = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSiguiente = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaUltimo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaGuardar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaEliminar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAceptar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSalir = New System.Windows.Forms.ToolStripButton()
        Me.ToolTipListRegIva = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipListFP = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnListCoIng = New System.Windows.Forms.Button()
        Me.txtCoIng = New System.Windows.Forms.TextBox()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlFind.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvList
        '
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Location = New System.Drawing.Point(8, 30)
        Me.dgvList.Name = "dgvList"
        Me.dgvList.Size = New System.Drawing.Size(570, 238)
        Me.dgvList.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabControl1.Location = New System.Drawing.Point(0, 72)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(685, 400)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlFind)
        Me.TabPage1.Controls.Add(Me.dgvList)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(677, 374)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Listado"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlFind
        '
        Me.pnlFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFind.Controls.Add(Me.lblFind)
        Me.pnlFind.Controls.Add(Me.txtFind)
        Me.pnlFind.Location = New System.Drawing.Point(22, 74)
        Me.pnlFind.Name = "pnlFind"
        Me.pnlFind.Size = New System.Drawing.Size(505, 72)
        Me.pnlFind.TabIndex = 10
        '
        'lblFind
        '
        Me.lblFind.Location = New System.Drawing.Point(31, 4)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(432, 23)
        Me.lblFind.TabIndex = 1
        Me.lblFind.Text = "Buscar :"
        Me.lblFind.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFind
        '
        Me.txtFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFind.Location = New System.Drawing.Point(24, 34)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(439, 20)
        Me.txtFind.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkCliAsJuridica)
        Me.TabPage2.Controls.Add(Me.txtApellido2)
        Me.TabPage2.Controls.Add(Me.lblApellido2)
        Me.TabPage2.Controls.Add(Me.txtApellido1)
        Me.TabPage2.Controls.Add(Me.lblApellido1)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.txtNIF)
        Me.TabPage2.Controls.Add(Me.txtNombre)
        Me.TabPage2.Controls.Add(Me.txtCodigo)
        Me.TabPage2.Controls.Add(Me.lblNombre)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(677, 374)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Cliente"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkCliAsJuridica
        '
        Me.chkCliAsJuridica.AutoSize = True
        Me.chkCliAsJuridica.Location = New System.Drawing.Point(479, 73)
        Me.chkCliAsJuridica.Name = "chkCliAsJuridica"
        Me.chkCliAsJuridica.Size = New System.Drawing.Size(101, 17)
        Me.chkCliAsJuridica.TabIndex = 40
        Me.chkCliAsJuridica.Text = "Entidad Juridica"
        Me.chkCliAsJuridica.UseVisualStyleBackColor = True
        '
        'txtApellido2
        '
        Me.txtApellido2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApellido2.Location = New System.Drawing.Point(29, 191)
        Me.txtApellido2.Name = "txtApellido2"
        Me.txtApellido2.Size = New System.Drawing.Size(403, 20)
        Me.txtApellido2.TabIndex = 22
        '
        'lblApellido2
        '
        Me.lblApellido2.BackColor = System.Drawing.Color.Transparent
        Me.lblApellido2.Location = New System.Drawing.Point(29, 174)
        Me.lblApellido2.Name = "lblApellido2"
        Me.lblApellido2.Size = New System.Drawing.Size(100, 20)
        Me.lblApellido2.TabIndex = 23
        Me.lblApellido2.Text = "Apellido 2"
        '
        'txtApellido1
        '
        Me.txtApellido1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApellido1.Location = New System.Drawing.Point(29, 150)
        Me.txtApellido1.Name = "txtApellido1"
        Me.txtApellido1.Size = New System.Drawing.Size(403, 20)
        Me.txtApellido1.TabIndex = 20
        '
        'lblApellido1
        '
        Me.lblApellido1.BackColor = System.Drawing.Color.Transparent
        Me.lblApellido1.Location = New System.Drawing.Point(29, 133)
        Me.lblApellido1.Name = "lblApellido1"
        Me.lblApellido1.Size = New System.Drawing.Size(100, 20)
        Me.lblApellido1.TabIndex = 21
        Me.lblApellido1.Text = "Apellido 1"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(332, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "N.I.F."
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(29, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 14)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Codigo"
        '
        'txtNIF
        '
        Me.txtNIF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNIF.Location = New System.Drawing.Point(332, 70)
        Me.txtNIF.Name = "txtNIF"
        Me.txtNIF.Size = New System.Drawing.Size(100, 20)
        Me.txtNIF.TabIndex = 1
        '
        'txtNombre
        '
        Me.txtNombre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNombre.Location = New System.Drawing.Point(29, 107)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(403, 20)
        Me.txtNombre.TabIndex = 2
        '
        'txtCodigo
        '
        Me.txtCodigo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodigo.Location = New System.Drawing.Point(29, 70)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(100, 20)
        Me.txtCodigo.TabIndex = 0
        '
        'lblNombre
        '
        Me.lblNombre.BackColor = System.Drawing.Color.Transparent
        Me.lblNombre.Location = New System.Drawing.Point(29, 93)
        Me.lblNombre.Name = "lblNombre"
        Me.lblNombre.Size = New System.Drawing.Size(100, 18)
        Me.lblNombre.TabIndex = 14
        Me.lblNombre.Text = "Nombre"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.txtProvincia)
        Me.TabPage4.Controls.Add(Me.txtCodPostal)
        Me.TabPage4.Controls.Add(Me.txtPoblacion)
        Me.TabPage4.Controls.Add(Me.txtDireccion)
        Me.TabPage4.Controls.Add(Me.Label4)
        Me.TabPage4.Controls.Add(Me.Label5)
        Me.TabPage4.Controls.Add(Me.Label6)
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Controls.Add(Me.txtFax)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.txtTelefono)
        Me.TabPage4.Controls.Add(Me.Label16)
        Me.TabPage4.Controls.Add(Me.txtEmail)
        Me.TabPage4.Controls.Add(Me.txtWWW)
        Me.TabPage4.Controls.Add(Me.Label17)
        Me.TabPage4.Controls.Add(Me.Label18)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(677, 374)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Direcciones"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'txtProvincia
        '
        Me.txtProvincia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProvincia.Location = New System.Drawing.Point(200, 148)
        Me.txtProvincia.Name = "txtProvincia"
        Me.txtProvincia.Size = New System.Drawing.Size(240, 20)
        Me.txtProvincia.TabIndex = 35
        '
        'txtCodPostal
        '
        Me.txtCodPostal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodPostal.Location = New System.Drawing.Point(37, 148)
        Me.txtCodPostal.Name = "txtCodPostal"
        Me.txtCodPostal.Size = New System.Drawing.Size(100, 20)
        Me.txtCodPostal.TabIndex = 34
        '
        'txtPoblacion
        '
        Me.txtPoblacion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPoblacion.Location = New System.Drawing.Point(37, 109)
        Me.txtPoblacion.Name = "txtPoblacion"
        Me.txtPoblacion.Size = New System.Drawing.Size(403, 20)
        Me.txtPoblacion.TabIndex = 33
        '
        'txtDireccion
        '
        Me.txtDireccion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDireccion.Location = New System.Drawing.Point(37, 68)
        Me.txtDireccion.Name = "txtDireccion"
        Me.txtDireccion.Size = New System.Drawing.Size(403, 20)
        Me.txtDireccion.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(37, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 18)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Dirección"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(37, 91)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 18)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Población"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(37, 132)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 18)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Codigo Postal"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(197, 132)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 18)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "Provincia"
        '
        'txtFax
        '
        Me.txtFax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFax.Location = New System.Drawing.Point(200, 194)
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(126, 20)
        Me.txtFax.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(200, 177)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 20)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Fax"
        '
        'txtTelefono
        '
        Me.txtTelefono.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTelefono.Location = New System.Drawing.Point(37, 194)
        Me.txtTelefono.Name = "txtTelefono"
        Me.txtTelefono.Size = New System.Drawing.Size(126, 20)
        Me.txtTelefono.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(37, 177)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 20)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "Teléfono"
        '
        'txtEmail
        '
        Me.txtEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail.Location = New System.Drawing.Point(37, 274)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(403, 20)
        Me.txtEmail.TabIndex = 3
        '
        'txtWWW
        '
        Me.txtWWW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWWW.Location = New System.Drawing.Point(37, 234)
        Me.txtWWW.Name = "txtWWW"
        Me.txtWWW.Size = New System.Drawing.Size(403, 20)
        Me.txtWWW.TabIndex = 2
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(37, 217)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 20)
        Me.Label17.TabIndex = 26
        Me.Label17.Text = "WWW"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(37, 257)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 20)
        Me.Label18.TabIndex = 27
        Me.Label18.Text = "E-Mail"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.btnListCoIng)
        Me.TabPage3.Controls.Add(Me.txtCoIng)
        Me.TabPage3.Controls.Add(Me.btnMandatoRef)
        Me.TabPage3.Controls.Add(Me.txtMandatoFecha)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.txtMandatoRef)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.txtIBAN)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.txtBIC)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.TabPage3.Controls.Add(Me.txtBanco)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.btnListFP)
        Me.TabPage3.Controls.Add(Me.txtFP)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.btnListRegIva)
        Me.TabPage3.Controls.Add(Me.txtRegIva)
        Me.TabPage3.Controls.Add(Me.chkImpAlbValorado)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(677, 374)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Datos Comerciales"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnMandatoRef
        '
        Me.btnMandatoRef.Image = My.Resources.Resources.Aceptar_24t
        Me.btnMandatoRef.Location = New System.Drawing.Point(446, 296)
        Me.btnMandatoRef.Name = "btnMandatoRef"
        Me.btnMandatoRef.Size = New System.Drawing.Size(32, 32)
        Me.btnMandatoRef.TabIndex = 42
        Me.btnMandatoRef.UseVisualStyleBackColor = True
        '
        'txtMandatoFecha
        '
        Me.txtMandatoFecha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMandatoFecha.Location = New System.Drawing.Point(487, 304)
        Me.txtMandatoFecha.Name = "txtMandatoFecha"
        Me.txtMandatoFecha.Size = New System.Drawing.Size(100, 20)
        Me.txtMandatoFecha.TabIndex = 40
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(487, 287)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 20)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "Fecha Mandato"
        '
        'txtMandatoRef
        '
        Me.txtMandatoRef.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMandatoRef.Location = New System.Drawing.Point(33, 304)
        Me.txtMandatoRef.Name = "txtMandatoRef"
        Me.txtMandatoRef.Size = New System.Drawing.Size(403, 20)
        Me.txtMandatoRef.TabIndex = 38
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(33, 287)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(123, 20)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "Referencia Mandato"
        '
        'txtIBAN
        '
        Me.txtIBAN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIBAN.Location = New System.Drawing.Point(33, 254)
        Me.txtIBAN.Name = "txtIBAN"
        Me.txtIBAN.Size = New System.Drawing.Size(403, 20)
        Me.txtIBAN.TabIndex = 36
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(33, 237)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 20)
        Me.Label13.TabIndex = 37
        Me.Label13.Text = "IBAN"
        '
        'txtBIC
        '
        Me.txtBIC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBIC.Location = New System.Drawing.Point(336, 207)
        Me.txtBIC.Name = "txtBIC"
        Me.txtBIC.Size = New System.Drawing.Size(100, 20)
        Me.txtBIC.TabIndex = 34
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(336, 190)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 20)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "BIC"
        '
        'txtBanco
        '
        Me.txtBanco.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBanco.Location = New System.Drawing.Point(33, 207)
        Me.txtBanco.Name = "txtBanco"
        Me.txtBanco.Size = New System.Drawing.Size(270, 20)
        Me.txtBanco.TabIndex = 32
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(33, 189)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 20)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Banco"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(298, 70)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 17)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Forma de Pago"
        '
        'btnListFP
        '
        Me.btnListFP.Image = My.Resources.Resources.ListBox_241
        Me.btnListFP.Location = New System.Drawing.Point(509, 84)
        Me.btnListFP.Name = "btnListFP"
        Me.btnListFP.Size = New System.Drawing.Size(32, 32)
        Me.btnListFP.TabIndex = 17
        Me.btnListFP.UseVisualStyleBackColor = True
        '
        'txtFP
        '
        Me.txtFP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFP.Location = New System.Drawing.Point(301, 89)
        Me.txtFP.Name = "txtFP"
        Me.txtFP.ReadOnly = True
        Me.txtFP.Size = New System.Drawing.Size(174, 20)
        Me.txtFP.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(30, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 16)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Regimen de Iva"
        '
        'btnListRegIva
        '
        Me.btnListRegIva.Image = My.Resources.Resources.ListBox_241
        Me.btnListRegIva.Location = New System.Drawing.Point(241, 83)
        Me.btnListRegIva.Name = "btnListRegIva"
        Me.btnListRegIva.Size = New System.Drawing.Size(32, 32)
        Me.btnListRegIva.TabIndex = 14
        Me.btnListRegIva.UseVisualStyleBackColor = True
        '
        'txtRegIva
        '
        Me.txtRegIva.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRegIva.Location = New System.Drawing.Point(33, 89)
        Me.txtRegIva.Name = "txtRegIva"
        Me.txtRegIva.ReadOnly = True
        Me.txtRegIva.Size = New System.Drawing.Size(174, 20)
        Me.txtRegIva.TabIndex = 13
        '
        'chkImpAlbValorado
        '
        Me.chkImpAlbValorado.AutoSize = True
        Me.chkImpAlbValorado.Checked = True
        Me.chkImpAlbValorado.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkImpAlbValorado.Location = New System.Drawing.Point(33, 36)
        Me.chkImpAlbValorado.Name = "chkImpAlbValorado"
        Me.chkImpAlbValorado.Size = New System.Drawing.Size(145, 17)
        Me.chkImpAlbValorado.TabIndex = 0
        Me.chkImpAlbValorado.Text = "Imprimir Albaran Valorado"
        Me.chkImpAlbValorado.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label20)
        Me.TabPage5.Controls.Add(Me.Label19)
        Me.TabPage5.Controls.Add(Me.txtObservCliFra)
        Me.TabPage5.Controls.Add(Me.txtObservCliAlb)
        Me.TabPage5.Controls.Add(Me.txtObservCliInt)
        Me.TabPage5.Controls.Add(Me.Label21)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(677, 374)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Observaciones"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(8, 104)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(225, 17)
        Me.Label20.TabIndex = 5
        Me.Label20.Text = "Observaciones a Imprimir en Albaranes :"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(164, 17)
        Me.Label19.TabIndex = 4
        Me.Label19.Text = "Observaciones de Cliente :"
        '
        'txtObservCliFra
        '
        Me.txtObservCliFra.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservCliFra.Location = New System.Drawing.Point(8, 211)
        Me.txtObservCliFra.Multiline = True
        Me.txtObservCliFra.Name = "txtObservCliFra"
        Me.txtObservCliFra.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservCliFra.Size = New System.Drawing.Size(412, 76)
        Me.txtObservCliFra.TabIndex = 3
        '
        'txtObservCliAlb
        '
        Me.txtObservCliAlb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservCliAlb.Location = New System.Drawing.Point(8, 121)
        Me.txtObservCliAlb.Multiline = True
        Me.txtObservCliAlb.Name = "txtObservCliAlb"
        Me.txtObservCliAlb.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservCliAlb.Size = New System.Drawing.Size(412, 76)
        Me.txtObservCliAlb.TabIndex = 2
        '
        'txtObservCliInt
        '
        Me.txtObservCliInt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservCliInt.Location = New System.Drawing.Point(8, 28)
        Me.txtObservCliInt.Multiline = True
        Me.txtObservCliInt.Name = "txtObservCliInt"
        Me.txtObservCliInt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservCliInt.Size = New System.Drawing.Size(412, 76)
        Me.txtObservCliInt.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(5, 197)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(228, 17)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Observaciones a Imprimir en Facturas :"
        '
        'txtFicha
        '
        Me.txtFicha.Location = New System.Drawing.Point(208, 38)
        Me.txtFicha.Name = "txtFicha"
        Me.txtFicha.Size = New System.Drawing.Size(323, 20)
        Me.txtFicha.TabIndex = 3
        Me.txtFicha.TabStop = False
        '
        'mnuFichaInicio
        '
        Me.mnuFichaInicio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaInicio.Image = My.Resources.Resources.b_dizq_24t
        Me.mnuFichaInicio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaInicio.Name = "mnuFichaInicio"
        Me.mnuFichaInicio.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaInicio.Text = "Inicio"
        '
        'mnuFichaAnterior
        '
        Me.mnuFichaAnterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAnterior.Image = My.Resources.Resources.b_izq_24t
        Me.mnuFichaAnterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAnterior.Name = "mnuFichaAnterior"
        Me.mnuFichaAnterior.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAnterior.Text = "Anterior"
        '
        'mnuFichaSiguiente
        '
        Me.mnuFichaSiguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaSiguiente.Image = My.Resources.Resources.b_dch_24t
        Me.mnuFichaSiguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaSiguiente.Name = "mnuFichaSiguiente"
        Me.mnuFichaSiguiente.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaSiguiente.Text = "Siguiente"
        '
        'mnuFichaUltimo
        '
        Me.mnuFichaUltimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaUltimo.Image = My.Resources.Resources.b_ddch_24t
        Me.mnuFichaUltimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaUltimo.Name = "mnuFichaUltimo"
        Me.mnuFichaUltimo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaUltimo.Text = "Ultimo"
        '
        'mnuFichaNuevo
        '
        Me.mnuFichaNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevo.Image = My.Resources.Resources.nuevoN_24t
        Me.mnuFichaNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevo.Name = "mnuFichaNuevo"
        Me.mnuFichaNuevo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevo.Text = "Nuevo"
        '
        'mnuFichaGuardar
        '
        Me.mnuFichaGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaGuardar.Image = My.Resources.Resources.grabarN_24t
        Me.mnuFichaGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaGuardar.Name = "mnuFichaGuardar"
        Me.mnuFichaGuardar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaGuardar.Text = "Guardar"
        '
        'mnuFichaEliminar
        '
        Me.mnuFichaEliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaEliminar.Image = My.Resources.Resources.eliminarN_24t
        Me.mnuFichaEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaEliminar.Name = "mnuFichaEliminar"
        Me.mnuFichaEliminar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaEliminar.Text = "Eliminar"
        '
        'mnuFichaAceptar
        '
        Me.mnuFichaAceptar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAceptar.Image = My.Resources.Resources.Aceptar_24t
        Me.mnuFichaAceptar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAceptar.Name = "mnuFichaAceptar"
        Me.mnuFichaAceptar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAceptar.Text = "Aceptar"
        '
        'mnuFichaSalir
        '
        Me.mnuFichaSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaSalir.Image = My.Resources.Resources.salirN_24t
        Me.mnuFichaSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaSalir.Name = "mnuFichaSalir"
        Me.mnuFichaSalir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaSalir.Text = "Salir"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton8, Me.ToolStripButton9})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(685, 29)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.b_dizq_24t
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton1.Text = "Inicio"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.b_izq_24t
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton2.Text = "Anterior"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.b_dch_24t
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton3.Text = "Siguiente"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Resources.b_ddch_24t
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton4.Text = "Ultimo"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = My.Resources.Resources.nuevoN_24t
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton5.Text = "Nuevo"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = My.Resources.Resources.grabarN_24t
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton6.Text = "Guardar"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = My.Resources.Resources.eliminarN_24t
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton7.Text = "Eliminar"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = My.Resources.Resources.Aceptar_24t
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton8.Text = "Aceptar"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.Image = My.Resources.Resources.salirN_24t
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton9.Text = "Salir"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(30, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 16)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "Cuenta de Ingresos asociada"
        '
        'btnListCoIng
        '
        Me.btnListCoIng.Image = My.Resources.Resources.ListBox_241
        Me.btnListCoIng.Location = New System.Drawing.Point(241, 138)
        Me.btnListCoIng.Name = "btnListCoIng"
        Me.btnListCoIng.Size = New System.Drawing.Size(32, 32)
        Me.btnListCoIng.TabIndex = 51
        Me.btnListCoIng.UseVisualStyleBackColor = True
        '
        'txtCoIng
        '
        Me.txtCoIng.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCoIng.Location = New System.Drawing.Point(33, 144)
        Me.txtCoIng.Name = "txtCoIng"
        Me.txtCoIng.ReadOnly = True
        Me.txtCoIng.Size = New System.Drawing.Size(174, 20)
        Me.txtCoIng.TabIndex = 50
        '
        'frmFraFichaClientes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(685, 472)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.txtFicha)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmFraFichaClientes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ficha de Clientes"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlFind.ResumeLayout(False)
        Me.pnlFind.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtFicha As System.Windows.Forms.TextBox
    Friend WithEvents mnuFichaInicio As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAnterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSiguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaUltimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAceptar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtNIF As System.Windows.Forms.TextBox
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents pnlFind As System.Windows.Forms.Panel
    Friend WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblNombre As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkImpAlbValorado As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnListFP As System.Windows.Forms.Button
    Friend WithEvents txtFP As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnListRegIva As System.Windows.Forms.Button
    Friend WithEvents txtRegIva As System.Windows.Forms.TextBox
    Friend WithEvents txtIBAN As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtBIC As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtBanco As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtTelefono As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtWWW As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents txtObservCliInt As System.Windows.Forms.TextBox
    Friend WithEvents txtObservCliFra As System.Windows.Forms.TextBox
    Friend WithEvents txtObservCliAlb As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ToolTipListRegIva As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipListFP As System.Windows.Forms.ToolTip
    Friend WithEvents txtMandatoFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtMandatoRef As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnMandatoRef As System.Windows.Forms.Button
    Friend WithEvents txtApellido2 As System.Windows.Forms.TextBox
    Friend WithEvents lblApellido2 As System.Windows.Forms.Label
    Friend WithEvents txtApellido1 As System.Windows.Forms.TextBox
    Friend WithEvents lblApellido1 As System.Windows.Forms.Label
    Friend WithEvents chkCliAsJuridica As System.Windows.Forms.CheckBox
    Friend WithEvents txtProvincia As System.Windows.Forms.TextBox
    Friend WithEvents txtCodPostal As System.Windows.Forms.TextBox
    Friend WithEvents txtPoblacion As System.Windows.Forms.TextBox
    Friend WithEvents txtDireccion As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnListCoIng As System.Windows.Forms.Button
    Friend WithEvents txtCoIng As System.Windows.Forms.TextBox

End Class

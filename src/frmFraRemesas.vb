' Declares the controls, data-access objects and working fields of a Windows Forms window,
' together with its construction and disposal. The fields are private to the class, so every part
' of this partial class shares one copy of them. The constructor must run InitializeComponent
' before any control is used, and Dispose releases the component container before the base form.
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Runtime.InteropServices
Imports MDIFra.modIdentificador
Imports System.Math
Imports MDIFra.clases
Imports MDIFra.modErrores

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFraRemesas
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in this class bind to these buttons' events through Handles
    ''' clauses, and assigning a new instance to the field re-binds those handlers automatically.
    ''' </summary>
    Friend WithEvents mnuRecEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuRecEliminarConRecibos As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuRecGenerar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCalcular As System.Windows.Forms.Button
    Friend WithEvents pnlConfigRem As System.Windows.Forms.Panel
    Friend WithEvents cmbRemEntrefechas As System.Windows.Forms.ComboBox
    Friend WithEvents btnMostrarRemesas As System.Windows.Forms.Button
    Friend WithEvents chkRemImpresos As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemSelec As System.Windows.Forms.CheckBox
    Friend WithEvents txtRemEstado As System.Windows.Forms.TextBox
    Friend WithEvents btnRemListEstado As System.Windows.Forms.Button
    Friend WithEvents chkRemEstado As System.Windows.Forms.CheckBox
    Friend WithEvents txtRemFechaFin As System.Windows.Forms.TextBox
    Friend WithEvents txtRemFechaIni As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemFechaCreacion As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtRemCtaBanco As System.Windows.Forms.TextBox
    Friend WithEvents btnRemListCtaBanco As System.Windows.Forms.Button
    Friend WithEvents chkRemCtaBanco As System.Windows.Forms.CheckBox
    Friend WithEvents mnuSalirSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImprimir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImprRemesa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImprRemesaCta As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' The DataSet, adapters and command builders live at class level, so data loaded by one
    ''' handler stays available to later handlers until the form is disposed.
    ''' </summary>
    Dim dsBase As DataSet
    Dim daRem As MySqlDataAdapter, daRec As MySqlDataAdapter, daRecRem As MySqlDataAdapter
    Dim dtRec As DataTable
    Dim cbRem As MySqlCommandBuilder, cbRec As MySqlCommandBuilder
    Dim cmdUpdate As MySqlCommand, cmdInsert As MySqlCommand, cmdDelete As MySqlCommand, cmdCommand As MySqlCommand

    Dim mregRem As datRem
    Dim mregCtaBanco As datCtaBanco
    Dim mregRec As datRec
    Dim mregCli As datCli
    Dim mregER As datER
    Dim mSelFraId As Long
    Dim mSelCliId As Long
    Dim mSelERRecId As Long, mSelERRemId As Long, mSelRemCtaBancoId As Long
    Dim FechaInicio As String, FechaFinal As String, RemFechaInicio As String, RemFechaFinal As String
    Dim strQry As String, strQryImpr As String
    Dim ArchivoXml As String
    Dim CliAsJuridica As Boolean, EmpAsJuridica As Boolean
    ''' <summary>
    ''' The XmlTextWriter and the counters beside it are fields rather than locals, so their values
    ''' persist between method calls.
    ''' </summary>
    Dim writer As System.Xml.XmlTextWriter, IdentificadorAcreedor As String, strtemp As String
    Dim contRecibos As Integer, contVtos As Integer, antVto As Date, strMensaje As String
    Private tipbtnListClientes As System.Windows.Forms.ToolTip
    Private tipbtnListEstado As System.Windows.Forms.ToolTip
    Private tipbtnListCtaBanco As System.Windows.Forms.ToolTip
    Private tipbtnListFacturas As System.Windows.Forms.ToolTip
    Private tipbtnCalcular As System.Windows.Forms.ToolTip
    Private tipbtnRemFecha As System.Windows.Forms.ToolTip
    Private tipbtnRemNombre As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' The control fields above stay Nothing until InitializeComponent runs, so nothing that
    ''' touches them may run before this call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if releasing the components
        ' throws.
        Try
            ' The container is disposed only on an explicit Dispose call, where disposing is True,
            ' not from a finalizer. It is skipped while the container is still Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class

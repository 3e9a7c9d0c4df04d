Option Explicit On
Option Strict Off

Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Xml.Serialization
Imports MySql
Imports MySql.Data.MySqlClient

''' <summary>
''' Shared state for the whole program; every form reads and writes these fields directly, so a
''' change here affects all of them.
''' </summary>
Module modSyroRex

#Region "Variables y constantes"

    ' Variables Generales y datos de incialización del programa 
    Public regempDef As datEmpresas
    Public reg_reisdeDef As datClientes_reisdes
    Public regCuenta As datCCC
    Public regSucursal As datSucursales
    Public regCliAgeDef As datClientesAge
    Public regCliDef As datCli
    Public regArtDef As datProductos
    Public regFamDef As datFamilias
    Public regFPDef As datFP
    Public regRIvadef As datIva
    Public regRetIRPF As datTipoRet
    Public regIvaEmp As datEmpresasIVa
    Public regRemesas As datRemesas
    Public regRecs As datRecibos
    Public regLote As datLote
    Public regDevoluciones As datDevoluciones
    Public regCoIngDef As datCoIng
    Public regTrab As datTrab

    'Variables de los diferentes tipos de líneas en los documenos 
    Public regEstDef As datEstados

    'Variables que indican que punteros de los arrays de tipos de Iva se utilizan para cada registro
    Public regRIvaNormal As Long
    ''' <summary>
    ''' MDIFra_Load sets these to 1, 2 and 3 together with regRIvaNormal.
    ''' </summary>
    Public regRIvaREquiv As Long
    Public regRIvaExento As Long

    ''' <summary>
    ''' Full paths of Config.dat and ConfigW.dat in the startup folder; MDIFra_Load fills them
    ''' before it opens configuration.
    ''' </summary>
    Public strArchivoConfig As String
    Public MenuOK As Boolean
    Public strDirectorio As String
    Public strArchivoConfigW As String
    Public wstrWinUsu As String
    Public wstrUserName As String
    Public wstrCodigoUsuario As String

    'Variables para guardar datos Usuario y Empresa
    Public perUser As New datTrab
    ''' <summary>
    ''' Created here with New; the record fields above get no initializer in this module.
    ''' </summary>
    Public empUsu As New datEmpresas
    Public perDef As New datTrab

    Public sentSQL As String

    ''' <summary>
    ''' Both come from the system clock in MDIFra_Load, so the working year is the calendar year at
    ''' startup.
    ''' </summary>
    Public dateEjer As Date
    Public AñoEjer As Integer

    ' Variables para Facturas y Albaranes

    Public flagDescuento As Integer

#End Region

End Module

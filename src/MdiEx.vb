' Declares plain data records, one Structure per kind of row, plus an enum and a COM interface
' declaration. None of them has methods, so all behaviour lives in the code that fills and reads
' them. Records are linked only by matching Long identifier fields, such as Fam_Id in both datFam
' and datProd, or CFra_Id in both datCFra and datCDFra, and nothing here enforces that the values
' agree. Because each record is a Structure, assigning it or passing it ByVal copies every field,
' so changing a copy leaves the original untouched.
Imports MDIFra
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Fields declared with Dim inside a Structure are Public. Unset fields hold their defaults: 0 for
''' numbers, False for Boolean, Nothing for String and Date.MinValue for Date.
''' </summary>
Public Structure datFra
    Dim Fra_Id As Long
    Dim numero As Long
    Dim fecha As Date
    Dim Cl_Id As Long
    ''' <summary>
    ''' Amounts are binary Double, so decimal cents are not stored exactly; for example, 0.1 + 0.2
    ''' gives 0.30000000000000004. Rounding to two decimals is left to whatever code computes these
    ''' fields.
    ''' </summary>
    Dim base As Double
    ''' <summary>
    ''' Iva is Integer while Ret is Single, so a fractional rate such as 10.5 assigned to Iva
    ''' becomes 10 under the language's banker's rounding, and 11.5 becomes 12.
    ''' </summary>
    Dim Iva As Integer
    Dim CuotaIVA As Double
    Dim Ret As Single
    Dim ImpRet As Double
    Dim Importe As Double
    Dim ObservFra As String
    Dim ObservFraImpr As String
    ''' <summary>
    ''' Sel and Impr are String here, whereas datInmov, datLibIngresos and datLibGastos declare Sel
    ''' as Boolean, so values cannot move between these records without conversion.
    ''' </summary>
    Dim Sel As String
    Dim Impr As String
    Dim FP_Id As Long
    Dim RIva_Id As Long
End Structure
''' <summary>
''' CFra_Id and Doc share their names with fields of datCFra, which is the only link between the two
''' records shown.
''' </summary>
Public Structure datCDFra
    Dim CDFra_Id As Long
    Dim Linea As Integer
    Dim Fam_Id As Long
    Dim Prod_Id As Long
    Dim Concepto As String
    Dim Unidades As Single
    Dim Precio As Double
    Dim Dto As Integer
    Dim Importe As Double
    Dim Iva_Id As Long
    Dim CFra_Id As Long
    Dim Doc As String
    Dim Pos As String
End Structure
Public Structure datFam
    Dim Fam_Id As Long
    Dim Nombre As String
    Dim Nemo As String
End Structure

''' <summary>
''' FNombre and FNemo sit beside Fam_Id and mirror datFam's Nombre and Nemo, but nothing here keeps
''' them in step with any datFam value.
''' </summary>
Public Structure datProd
    Dim Prod_Id As Long
    Dim Codigo As String
    Dim Nombre As String
    Dim Unidades As Single
    Dim Precio As Double
    Dim Dto As Integer
    Dim Iva_Id As Long
    Dim Iva As Integer
    Dim Fam_Id As Long
    Dim FNombre As String
    Dim FNemo As String
End Structure
Public Structure datAlb
    Dim Alb_Id As Long
    Dim numero As Long
    Dim fecha As Date
    Dim Cl_Id As Long
    Dim base As Double
    Dim Iva As Integer
    Dim CuotaIVA As Double
    Dim Importe As Double
    Dim ObservAlb As String
    Dim ObservAlbImpr As String
    Dim ObservFra As String
    Dim Sel As String
    Dim Impr As String
    Dim FP_Id As Long
    Dim RIva_Id As Long
    Dim FraNum As Long
End Structure


''' <summary>
''' Date is a value type, so an unset FechaBaja reads as Date.MinValue rather than Nothing, and any
''' "no date" test must compare against that value.
''' </summary>
Public Structure datInmov
    Dim Inmov_Id As Long
    Dim Codigo As String
    Dim Nombre As String
    Dim Pr_Id As Long
    Dim ProvNFactura As String
    Dim ProvFechaFactura As Date
    Dim FechaInicioAmort As Date
    Dim CientoAmort As Integer
    Dim ValorInicial As Double
    Dim ValorAmort As Double
    Dim ValorPdte As Double
    Dim FechaBaja As Date
    Dim Sel As Boolean
    Dim ObservInmov As String
End Structure


''' <summary>
''' Identity, contact and banking details are all plain String, with no length or format checks at
''' this level.
''' </summary>
Public Structure datCli
    Dim Cl_Id As Long
    Dim Codigo As String
    Dim Cuenta As String
    Dim Nombre As String
    Dim Apellido1 As String
    Dim Apellido2 As String
    Dim Direccion As String
    Dim CodPostal As String
    Dim Poblacion As String
    Dim Provincia As String
    Dim NIF As String
    Dim Telefono1 As String
    Dim Telefono2 As String
    Dim WWW As String
    Dim Email As String
    Dim Banco As String
    Dim BIC As String
    Dim IBAN As String
    Dim MandatoRef As String
    Dim MandatoFecha As Date
    Dim FP_Id As Long
    Dim RIva_Id As Long
    Dim CoIng_Id As Long
    Dim dtCom As Integer
    Dim ImpAlbValor As Boolean
    Dim NCopAlb As Integer
    Dim NCopFra As Integer
    Dim CliAsJuridica As Boolean
    Dim ObservInt As String
    Dim ObservAlb As String
    Dim ObservFra As String
End Structure

''' <summary>
''' Matches datCli field for field, except that it uses Pr_Id, CoGas_Id and PrAsJuridica and has no
''' MandatoRef or MandatoFecha.
''' </summary>
Public Structure datProv
    Dim Pr_Id As Long
    Dim Codigo As String
    Dim Cuenta As String
    Dim Nombre As String
    Dim Apellido1 As String
    Dim Apellido2 As String
    Dim Direccion As String
    Dim CodPostal As String
    Dim Poblacion As String
    Dim Provincia As String
    Dim NIF As String
    Dim Telefono1 As String
    Dim Telefono2 As String
    Dim WWW As String
    Dim Email As String
    Dim Banco As String
    Dim BIC As String
    Dim IBAN As String
    Dim FP_Id As Long
    Dim RIva_Id As Long
    Dim CoGas_Id As Long
    Dim dtCom As Integer
    Dim ImpAlbValor As Boolean
    Dim NCopAlb As Integer
    Dim NCopFra As Integer
    Dim PrAsJuridica As Boolean
    Dim ObservInt As String
    Dim ObservAlb As String
    Dim ObservFra As String
End Structure


Public Structure datCoIng
    Dim CoIng_Id As Long
    Dim Nombre As String
End Structure
Public Structure datCoGas
    Dim CoGas_Id As Long
    Dim Nombre As String
End Structure
Public Structure datFP
    Dim FP_Id As Long
    Dim Nombre As String
    Dim Plazos As Integer
    Dim PDias As Integer
    Dim MDias As Integer
    Dim DM As String
End Structure
Public Structure datRIva
    Dim RIva_Id As Long
    Dim Nombre As String
End Structure

Public Structure datEmp
    Dim Emp_Id As Long
    Dim Cuenta As String
    Dim Nombre As String
    Dim Apellido1 As String
    Dim Apellido2 As String
    Dim Direccion As String
    Dim CodPostal As String
    Dim Poblacion As String
    Dim Provincia As String
    Dim NIF As String
    Dim Telefono1 As String
    Dim Telefono2 As String
    Dim WWW As String
    Dim Email As String
    Dim CtaBanco_Id As Long
    Dim Banco As String
    Dim BIC As String
    Dim IBAN As String
    Dim Iva_Id As Long
    Dim EmpAsJuridica As Boolean
    Dim Ret As Single
End Structure
Public Structure datCFra
    Dim CFra_Id As Long
    Dim Nombre As String
    Dim Doc As String
End Structure

''' <summary>
''' X509Certificate is a class, so copying this Structure copies only the reference, and both copies
''' share one certificate object. The valido and buscarCertFNMT flags have no logic attached here.
''' </summary>
Public Structure datCertificadoSys
    Dim CertificadoSys As X509Certificate
    Dim Archivo As String
    Dim Contraseña As String
    Dim Tipo As String
    Dim buscarCertFNMT As Boolean
    Dim valido As Boolean
End Structure

Public Structure datCtaBanco
    Dim CtaBanco_Id As Long
    Dim Banco As String
    Dim BIC As String
    Dim IBAN As String
    Dim SufijoRecibos As String
End Structure
''' <summary>
''' Each member has an explicit value, so reordering the members keeps 0, 1 and 2 bound to the same
''' names. The language also allows any other integer to be cast to FechaFra, and such a value
''' matches none of them.
''' </summary>
Public Enum FechaFra
    FechaAlbaran = 0
    FechaIntro = 1
    FechaUltimaFra = 2
End Enum

''' <summary>
''' IFecha and FFecha are String rather than Date, so comparing them orders text character by
''' character. That matches date order only when both use a fixed-width, year-first layout.
''' </summary>
Public Structure datEntrefechas
    Dim Nombre As String
    Dim IFecha As String
    Dim FFecha As String
End Structure
''' <summary>
''' Iva and Rec are Single rates, holding about seven significant digits, while base, civa and crec
''' are Double amounts.
''' </summary>
Public Structure datIva
    Dim Iva_Id As Long
    Dim Nombre As String
    Dim Iva As Single
    Dim Rec As Single
    Dim base As Double
    Dim civa As Double
    Dim crec As Double
End Structure
''' <summary>
''' Same layout as datLGIva except for the owning identifier, which is LibIng_Id here and LibGas_Id
''' there.
''' </summary>
Public Structure datLIIva
    Dim LIIva_Id As Long
    Dim LibIng_Id As Long
    Dim Iva_Id As Long
    Dim Base As Double
    Dim CuotaIva As Double
    Dim Recargo As Double
    Dim iva As Single
    Dim rec As Single
End Structure
Public Structure datLGIva
    Dim LGIva_Id As Long
    Dim LibGas_Id As Long
    Dim Iva_Id As Long
    Dim Base As Double
    Dim CuotaIva As Double
    Dim Recargo As Double
    Dim iva As Single
    Dim rec As Single
End Structure
''' <summary>
''' NumRec and Importe are stored as plain values, and nothing here keeps them consistent with the
''' datRec records whose Rem_Id matches.
''' </summary>
Public Structure datRem
    Dim Rem_Id As Long
    Dim Nemo As String
    Dim IdentificadorRemesa As String
    Dim ExtracUnico As Boolean
    Dim Servicio As String
    Dim ServicioLocal As String
    Dim CtaBanco_Id As Long
    Dim Financiada As Boolean
    Dim fecha As Date
    Dim Vto As Date
    Dim NumRec As Integer
    Dim Importe As Double
    Dim ER_Id As Long
End Structure
Public Structure datER
    Dim ER_Id As Long
    Dim Nombre As String
End Structure
''' <summary>
''' numero is String here, while datFra and datAlb declare numero as Long.
''' </summary>
Public Structure datRec
    Dim Rec_Id As Long
    Dim numero As String
    Dim Cl_Id As Long
    Dim Fra_Id As Long
    Dim LibIng_Id As Long
    Dim Importe As Double
    Dim Lugar As String
    Dim fecha As Date
    Dim Vto As Date
    Dim NPlazo As Integer
    Dim TPlazo As Integer
    Dim Sel As String
    Dim Impr As String
    Dim ER_Id As Long
    Dim Rem_Id As Long
    Dim Observ As String
End Structure
''' <summary>
''' Mirrors datRec, with Pr_Id, LibGas_Id and RemP_Id in place of Cl_Id, LibIng_Id and Rem_Id.
''' </summary>
Public Structure datPag
    Dim Pag_Id As Long
    Dim numero As String
    Dim Pr_Id As Long
    Dim Fra_Id As Long
    Dim LibGas_Id As Long
    Dim Importe As Double
    Dim Lugar As String
    Dim fecha As Date
    Dim Vto As Date
    Dim NPlazo As Integer
    Dim TPlazo As Integer
    Dim Sel As String
    Dim Impr As String
    Dim ER_Id As Long
    Dim RemP_Id As Long
    Dim Observ As String
End Structure
Public Structure datLibIngresos
    Dim LibIng_Id As Long
    Dim Fecha As Date
    Dim Numero As String
    Dim Cl_Id As Long
    Dim Concepto As String
    Dim Base As Double
    Dim IVA As Integer
    Dim CuotaIVA As Double
    Dim Ret As Single
    Dim ImpRet As Double
    Dim Importe As Double
    Dim CoIng_Id As Long
    Dim Sel As Boolean
End Structure
''' <summary>
''' Mirrors datLibIngresos, with Pr_Id and CoGas_Id in place of Cl_Id and CoIng_Id.
''' </summary>
Public Structure datLibGastos
    Dim LibGas_Id As Long
    Dim Fecha As Date
    Dim Numero As String
    Dim Pr_Id As Long
    Dim Concepto As String
    Dim Base As Double
    Dim IVA As Integer
    Dim CuotaIVA As Double
    Dim Ret As Single
    Dim ImpRet As Double
    Dim Importe As Double
    Dim CoGas_Id As Long
    Dim Sel As Boolean
End Structure
Namespace Global.PDFCreator
''' <summary>
''' The Global prefix on the enclosing namespace places this interface in that root namespace
''' regardless of the project's root namespace. ComImport with this Guid makes the runtime treat it
''' as the COM interface with that IID, so member order and signatures must match the COM
''' definition. Each DispId fixes the dispatch number used for late-bound calls.
''' </summary>
<ComImport(), Guid("223736F0-C0B8-49F6-9A96-06AD39A13E6F")>
Public Interface _clsPDFCreator
    <DispId(1745027126)>
    Property cPrinterStop() As Boolean
    ''' <summary>
    ''' Because this property is Default, an option can be read as obj("Name"). The name is
    ''' marshalled as a BSTR and the value comes back as Object, so callers must convert it.
    ''' </summary>
    <DispId(1745027124)>
    Default Property cOption(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal PropertyName As String) As Object
    <DispId(1745027115)>
    ReadOnly Property cCountOfPrintjobs() As Integer
    <DispId(1610809419)>
    Function cClose() As Boolean
    ''' <summary>
    ''' Both parameters are Optional, so cStart() passes Nothing for Params, which marshals as a
    ''' null BSTR, and False for ForceInitialize.
    ''' </summary>
    <DispId(1610809420)>
    Function cStart(<[In](), MarshalAs(UnmanagedType.BStr)> Optional ByVal Params As String = Nothing, <[In]()> Optional ByVal ForceInitialize As Boolean = False) As Boolean
    <DispId(1610809421)>
    Sub cClearCache()
End Interface
End Namespace

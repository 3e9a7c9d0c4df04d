' Shared state and services for the whole program: global and default records, settings,
' conversion helpers, number-to-words text, database start-up and invoicing. Main runs MDIFra;
' AbrirBaseDatos loads the company row through the shared myConn, guarantees default VAT,
' payment-form, concept, family and product rows, and fills LIva, which every invoice total is
' computed with. FacturarAlbaran attaches a delivery note to an invoice, renumbers lines,
' recomputes totals and can rebuild receipts; QuitFacturarAlbaran undoes that, and EliminarAlbaran
' and EliminarFactura call it before deleting. The billing routines open myConn when closed and
' close it on exit, and most errors are swallowed silently.
Option Explicit On
Option Strict Off

Imports System.Drawing.Printing
Imports System.Drawing
Imports MySql
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Win32
Imports System.Xml.Serialization
Imports MySql.Data.MySqlClient

Imports MITyCLibAPI
Imports MITyCLibXADES
Imports System.Math
Imports System.Windows.Forms

Module modSyroRex

    'Datos de la aplicacion
    Public regEmp As datEmp
    ''' <summary>
    ''' Working copies of the current records, shared by the forms; regEmp, declared just above, is
    ''' filled by AbrirBaseDatos, and its Poblacion becomes the Lugar of every receipt the invoicing
    ''' routines write.
    ''' </summary>
    Public regCli As datCli
    Public regProv As datProv
    Public regProd As datProd
    Public regFam As datFam
    Public regFP As datFP
    Public regIva As datIva
    ''' <summary>
    ''' One entry per row of the Iva table, filled by AbrirBaseDatos; the invoice total routines
    ''' reset and reuse its base, civa and crec fields as running sums, so it is shared scratch
    ''' state and two total computations must not run at the same time.
    ''' </summary>
    Public LIva() As datIva
    Public regAlb As datAlb
    Public regFra As datFra
    Public regCFra As datCFra
    Public regCDFra As datCDFra
    Public regRec As datRec
    Public regCtaBanco As datCtaBanco
    Public regRem As datRem
    Public regER As datER
    Public regRIva As datRIva
    Public regLibIngresos As datLibIngresos
    Public regLibGastos As datLibGastos
    Public regCoIng As datCoIng
    Public regCoGas As datCoGas
    Public regLIIva As datLIIva
    Public regLGIva As datLGIva
    Public regInmov As datInmov

    ''' <summary>
    ''' Fallback rows that AbrirBaseDatos creates when missing and copies here; regFPdef is used
    ''' whenever an invoice's payment form cannot be found, and regFamdef and regIvadef supply the
    ''' ids of the default product row.
    ''' </summary>
    Public regFPdef As datFP
    Public regFamdef As datFam
    Public regIvadef As datIva
    ''' <summary>
    ''' Set in MDIFra_Load, not read from the database.
    ''' </summary>
    Public regRIvadef As datRIva
    Public regProddef As datProd
    Public regCoIngdef As datCoIng
    Public regCoGasdef As datCoGas
    Public regCliDef As datCli

    'Variables que indican que punteros de los arrays de tipos de Iva se utilizan para cada registro
    Public regRIvaNormal As Long
    ''' <summary>
    ''' All three are set in MDIFra_Load, to 1, 2 and 3.
    ''' </summary>
    Public regRIvaREquiv As Long
    Public regRIvaExento As Long

    'Datos de Cartas de pago
    Public Entrefechas(16) As datEntrefechas
    ''' <summary>
    ''' Entrefechas(16) gives 17 elements, indexes 0 to 16.
    ''' </summary>
    Public SelectItem As Boolean

    'Variable de Archivos y Directorios
    Public strArchivo As String
    Public strArchivoName As String
    Public strArchivoConfig As String
    Public MenuOK As Boolean
    Public wstrWinUsu As String
    Public wstrUserName As String
    Public wstrCodigoUsuario As String
    Public sentSQL As String
    Public strArchivoConfigW As String
    Public strDirectorio As String
    Public strDirArchivo As String

    'Datos del ufecha
    ''' <summary>
    ''' Both come from the system clock in MDIFra_Load, so the working year is the calendar year at
    ''' startup.
    ''' </summary>
    Public AñoEjer As Integer   'Año activo en la aplicacion
    Public dateEjer As Date

    ' Variables para Facturas y Albaranes
    Public flagDescuento As Integer

    'Datos de conexion MySql
    Public strConexion As String
    ''' <summary>
    ''' The one connection every routine here uses; they assume it has already been created with its
    ''' connection string, and only open and close it.
    ''' </summary>
    Public myConn As MySqlConnection

    'Datos de Lectura de la BD (Variables gloables del Espaciode Nombre
    Public gProgramaDemo As Boolean

    ''' <summary>
    ''' Its buscarCertFNMT flag decides how certificados filters the store, and its CertificadoSys
    ''' field receives the certificate the user picks.
    ''' </summary>
    Public CertificadoSys As datCertificadoSys

    Public Sub Main()
        ' Runs the message loop on the default MDIFra instance; the program ends when that window
        ' closes.
        Application.Run(MDIFra)
    End Sub

    ''' <summary>
    ''' Funcion para redondear un número
    ''' </summary>
    ''' <param name="dblNumero">(Double) Número a redondear</param>
    ''' <param name="intDec">(integer) Número de decimales</param>
    ''' <param name="Redondear">(boolean) True => Redondea / False => Trunca</param>
    ''' <returns>(double) El número redondeado</returns>
    ''' <remarks></remarks>
    Public Function FormatNum(ByVal dblNumero As Double, ByVal intDec As Integer, ByVal Redondear As Boolean) As Double
        Dim dblEnt As Double
        Dim dblPot As Double
        ' Adding ±0.5 before Fix rounds halves away from zero, and adding 0 truncates. With intDec
        ' 2: 1.125 gives 112.5 + 0.5 = 113, so 1.13; -1.125 gives -112.5 - 0.5 = -113, so -1.13;
        ' truncating 1.129 gives Fix(112.9) = 112, so 1.12. A negative intDec works on tens:
        ' intDec -1 turns 126 into 130.
        If Redondear = True Then
            If dblNumero < 0 Then
                dblEnt = -0.5
            Else : dblEnt = 0.5
            End If
        Else
            dblEnt = 0
        End If

        dblPot = 10 ^ intDec 'Potencia de 10 con los decimales
        FormatNum = Fix(dblNumero * dblPot + dblEnt) / dblPot
    End Function

    Public Function ValCDbl(ByVal valor As Object) As Double
        Dim resultado As Double = 0
        Try
            If TypeOf valor Is String Then
                If valor.ToString.Contains(",") And valor.ToString.Contains(".") Then
                    valor = valor.ToString.Replace(".", String.Empty)
                Else : valor = valor.ToString.Replace(".", ",")
                End If
            End If

            resultado = Convert.ToDouble(valor)
        Catch ex As Exception
            resultado = 0
        End Try
        Return (resultado)
    End Function

    Public Function ValCDbl(ByVal valor As Object, ByVal formato As Boolean) As Double
        ' Same as the one-argument overload, but the caller decides instead of the mixed-separator
        ' test: formato True always drops dots ('1.234' gives 1234), False turns them into commas
        ' ('1.234' gives '1,234', read as 1.234 under a comma-decimal culture).
        Dim resultado As Double = 0
        Try
            If TypeOf valor Is String Then
                If formato Then
                    valor = valor.ToString.Replace(".", String.Empty)
                Else : valor = valor.ToString.Replace(".", ",")
                End If
            End If

            resultado = Convert.ToDouble(valor)
        Catch ex As Exception
            resultado = 0
        End Try
        Return (resultado)
    End Function
    ''' <summary>
    ''' Funcion que sirve para validar un Codigo String ===> (String)
    ''' </summary>
    ''' <param name="varDato"></param>
    ''' <param name="varLong">Longitud Maxima del Codigo</param>
    ''' <returns></returns>
    ''' <remarks>(STRING)</remarks>
    Public Function ValCodigo(ByVal varDato As String, ByVal varLong As Integer) As String
        ' The code is trimmed, upper-cased and cut to varLong. A dot marks where zeros go: it is
        ' removed and enough zeros are inserted in its place to bring the length up to varLong, so
        ' with varLong 9 'txt.5' becomes 'TXT' + '00000' + '5' = 'TXT000005'. Without a dot the
        ' text is padded on the right with zeros to nine characters, 'AB' giving 'AB0000000'.
        ' Blank input and any exception return an empty string.
        Dim intLong, pos, NCeros As Integer
        Dim strRet, strIns As String
        ValCodigo = ""
        strRet = ""

        Try
            varDato = varDato.Trim
            If varDato = "" Then Exit Function
            varDato = varDato.ToUpper
            'Comprobación de Longitud de código
            intLong = varDato.Length
            If intLong > varLong Then
                varDato = varDato.Substring(0, varLong)
            End If
            pos = varDato.IndexOf(".")
            intLong = varDato.Length
            strIns = ""
            NCeros = 0
            If pos = -1 Then
                NCeros = varLong - intLong
                strRet = varDato.PadRight(9, "0")
            Else
                intLong = intLong - 1
                NCeros = varLong - intLong
                strIns = strIns.PadRight(NCeros, "0")
                strRet = varDato.Substring(0, pos) + strIns + varDato.Substring(pos + 1)
            End If
        Catch ex As Exception
            strRet = ""
        End Try

        ValCodigo = strRet
    End Function
    ''' <summary>
    ''' Funcion para comprobar una fecha ==> (String)
    ''' </summary>
    ''' <param name="valor">Cadena de caracteres a validar</param>
    ''' <param name="tipo">(Char)Tipo de formato "E" => español / "I" = inglés.
    ''' Cualquier otro caracter, es el formato a devolver</param>
    ''' <param name="DatError">Cadena de caracteres vacia ==> No se produce Error
    ''' Si es distinto de vacío => Valor que se devuelve si se produce un error.</param>
    ''' <returns>(String) cadena con el Formato selecionado => tipo "E", tipo "I"
    ''' Si se ha pasado otro caracter, cadena con ese formato (mm/dd/yyyy)</returns>
    ''' <remarks></remarks>
    Public Function ValCDate(ByRef valor As String, ByVal tipo As String, ByVal DatError As Object) As String
        ' Input without slashes is expanded before parsing: four digits are read as DDMM and get
        ' AñoEjer as year, so '0503' becomes '05/03/' followed by AñoEjer; six or eight digits get
        ' slashes after the second and fourth digit, DDMMYY becoming DD/MM/YY; other lengths pass
        ' on as typed. IsDate and Convert.ToDateTime then parse with the current culture, so the
        ' day and month order comes from the culture.
        Dim intLong As Integer
        Dim retFecha As Date
        Dim strFecha, cadena As String
        ValCDate = DatError
        Try
            'Modificación 3
            'La fecha se pasa por referencia, para devolver el formato dd/mm/yyyy ==> String
            strFecha = valor
            'Controla que la fecha introducida sea correcta
            If strFecha.IndexOf("/") = -1 Then
                intLong = strFecha.Length
                If intLong = 4 Then
                    strFecha = strFecha.Insert(2, "/") + "/" + AñoEjer.ToString
                ElseIf intLong = 6 Or intLong = 8 Then
                    strFecha = strFecha.Insert(2, "/")
                    strFecha = strFecha.Insert(5, "/")
                End If
            End If
            If IsDate(strFecha) Then
                retFecha = strFecha
                retFecha = Convert.ToDateTime(strFecha)
            Else
                ' An unparsable string makes DatError itself the date; if DatError cannot become a
                ' Date, the Catch returns DatError unchanged instead of a formatted date.
                retFecha = DatError
            End If
            If tipo = "E" Or tipo = "e" Then
                ValCDate = Format(retFecha, "dd/MM/yyyy")
            ElseIf tipo = "I" Or tipo = "i" Then
            Else
                ValCDate = Format(retFecha, tipo)
            End If
        Catch ex As Exception
            ValCDate = DatError
        End Try
    End Function

    Public Function ValCDate(ByRef valor As String, ByVal tipo As String, ByVal DatError As Object, ByVal año As Integer) As String
        ' Same expansion as the three-argument overload, but four-digit input takes its year from
        ' año, and after parsing the date is always moved into año.
        Dim intLong As Integer
        Dim retFecha As Date
        Dim strFecha, cadena As String
        ValCDate = DatError
        Try
            'La fecha se pasa por referencia, para devolver el formato dd/mm/yyyy ==> String
            strFecha = valor
            'Controla que la fecha introducida sea correcta
            If strFecha.IndexOf("/") = -1 Then
                intLong = strFecha.Length
                If intLong = 4 Then
                    strFecha = strFecha.Insert(2, "/") + "/" + año.ToString
                ElseIf intLong = 6 Or intLong = 8 Then
                    strFecha = strFecha.Insert(2, "/")
                    strFecha = strFecha.Insert(5, "/")
                End If
            End If
            If IsDate(strFecha) Then
                retFecha = strFecha
                retFecha = Convert.ToDateTime(strFecha)
            Else
                retFecha = DatError
            End If
            ' DateSerial keeps month and day, replaces the year and normalises overflow, so 29
            ' February moved into a year that is not a leap year comes out as 1 March.
            If Year(retFecha) <> año Then
                retFecha = DateSerial(año, Month(retFecha), DateAndTime.Day(retFecha))
            End If

            If tipo = "E" Or tipo = "e" Then
                ValCDate = Format(retFecha, "dd/MM/yyyy")
            ElseIf tipo = "I" Or tipo = "i" Then
            Else
                ValCDate = Format(retFecha, tipo)
            End If
        Catch ex As Exception
            ValCDate = DatError
        End Try
    End Function
    ''' <summary>
    ''' Funcion que sirve para validar un dato ==> (String)
    ''' </summary>
    ''' <param name="varDato">Dato a Validar</param>
    ''' <param name="varLong">Longitud Maxima de la cadena o 0 si no hay longitud</param>
    ''' <param name="DatError">Cadena de caracteres vacia ==> No se produce Error
    ''' Si es distinto de vacío => Valor que se devuelve si se produce un error</param>
    ''' <returns>Codigo Validado El maximo número de caracteres posibles</returns>
    ''' <remarks>(STRING)</remarks>
    Public Function ValString(ByVal varDato As Object, ByVal varLong As Integer, ByVal DatError As Object) As String
        ' Convert.ToString turns Nothing and DBNull into an empty string, so they, like all-space
        ' text, leave the DatError result set at the start. Other text is returned untrimmed and
        ' cut to varLong characters when varLong is positive: '  abc ' with varLong 4 gives '
        ' ab'.
        Dim intLong As Integer
        Dim strRet As String
        Dim auxDato As Object
        ValString = DatError

        Try
            strRet = Convert.ToString(varDato)
            If IsNothing(strRet) Or strRet.Trim = "" Then Exit Function
            'Comprobación de Longitud de la cadena
            intLong = strRet.Length
            If varLong > 0 And intLong > varLong Then
                ValString = strRet.Substring(0, varLong)
            Else
                ValString = strRet
            End If
        Catch ex As Exception
            ValString = DatError
        End Try

    End Function
    ''' <summary>
    ''' Funcion que sirve para validar un dato ==> (String)
    ''' </summary>
    ''' <param name="varDato">Dato a Validar</param>
    ''' <param name="varTipo">Tipo de los Datos a Validar(Text, Date, Boolean).
    ''' Si son string => Validamos la longitud máxima</param>
    ''' <param name="varLong">Longitud Maxima de la cadena</param>
    ''' <param name="DatError">Cadena de caracteres vacia ==> No se produce Error
    ''' Si es distinto de vacío => Valor que se devuelve si se produce un error</param>
    ''' <returns>Dato Validado</returns>
    ''' <remarks>(Object)</remarks>
    Public Function ValField(ByVal varDato As Object, ByVal varTipo As String, ByVal varLong As Integer, ByVal DatError As Object) As Object
        ' DatError is the result for Nothing, DBNull and any varTipo not handled below. 'Text'
        ' returns the value cut to varLong when varLong is positive, or DatError when it is empty;
        ' 'Date' converts only values IsDate accepts; 'Id' returns a Double or DatError. 'Boolean'
        ' converts outside any Try, so a value Convert.ToBoolean rejects raises an exception to
        ' the caller instead of giving DatError.
        ValField = DatError

        Try
            If IsNothing(varDato) Then
                ValField = DatError
                Exit Function
            End If
            If IsDBNull(varDato) Then
                ValField = DatError
                Exit Function
            End If
        Catch ex As Exception
            ValField = DatError
            Exit Function
        End Try

        Select Case varTipo
            Case Is = "Text"
                If varDato = "" Then
                    ValField = DatError
                Else
                    If varLong > 0 Then
                        ValField = Left(varDato, varLong)
                    Else
                        ValField = varDato
                    End If
                End If
            Case Is = "Date"
                If Not IsDate(varDato) Then
                    ValField = DatError
                Else
                    ValField = Convert.ToDateTime(varDato)
                End If
            Case Is = "Boolean"
                ValField = Convert.ToBoolean(varDato)
            Case Is = "Id"
                Try
                    ValField = Convert.ToDouble(varDato)
                Catch ex As Exception
                    ValField = DatError
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Spells the integer part of a number in Spanish words. The absolute value is read in three
    ''' groups from the right (i = 7 units, 4 thousands, 1 millions); each group's words are put in
    ''' front of what is already built, and the scale word for the next group is put in front just
    ''' before that group is read. Words whose ending depends on gender carry a '$' that is replaced
    ''' with 'o' or 'a' from masculino at the end of each pass. Zero returns 'Cero'.
    ''' </summary>
    Public Function NumberToString(ByVal number As Double, ByVal masculino As Boolean) As String
        Dim s As String
        Dim strAux As String
        Dim str1, str2 As String
        Dim i, p, n As Integer
        Dim np, nd, nu As Integer
        If (number = 0) Then
            Return "Cero"
        End If
        If (number < 0) Then number = number * -1
        ' Fix drops the fraction and the sign was dropped above, so 1234.9 and -1234 both become
        ' the digits '1234', padded here to '000001234'.
        strAux = Fix(number)
        Do While (Len(strAux) < 9)
            strAux = "0" & strAux
        Loop
        s = ""
        i = 7
        Do While (i >= 1)
            If (CInt(Mid(strAux, i, 3)) <> 0) Then
                ' np is the group's last two digits minus 10, so 0 to 19 picks the words from ten
                ' to twenty-nine directly (a group ending in 21 gives np 11); every other value,
                ' including units 1 to 9 as a negative np, falls to Case Else, which builds tens
                ' and units separately.
                np = CInt(Mid(strAux, i + 1, 2)) - 10
                Select Case (np)
                    Case 0
                        s = "diez " & s
                    Case 1
                        s = "once " & s
                    Case 2
                        s = "doce " & s
                    Case 3
                        s = "trece " & s
                    Case 4
                        s = "catorce " & s
                    Case 5
                        s = "quince " & s
                    Case 6
                        s = "dieciseis " & s
                    Case 7
                        s = "diecisiete " & s
                    Case 8
                        s = "dieciocho " & s
                    Case 9
                        s = "diecinueve " & s
                    Case 10
                        s = "veinte " & s
                    Case 11
                        If (i > 1) Then
                            ' Placement decides the ending: in the units and thousands groups
                            ' 'veintiun$' becomes 'veintiuno' or 'veintiuna' when the $ is
                            ' replaced, 21 feminine giving 'Veintiuna', while the millions group
                            ' keeps 'veintiun' before 'millones'.
                            s = "veintiun$ " & s
                        Else
                            s = "veintiun " & s
                        End If
                    Case 12
                        s = "veintidos " & s
                    Case 13
                        s = "veintitrés " & s
                    Case 14
                        s = "veinticuatro " & s
                    Case 15
                        s = "veinticinco " & s
                    Case 16
                        s = "veintiseis " & s
                    Case 17
                        s = "veintisiete " & s
                    Case 18
                        s = "veintiocho " & s
                    Case 19
                        s = "veintinueve " & s
                    Case Else
                        ' nu is the units digit; 0 adds no word, so 30 gives only 'treinta'.
                        nu = CInt(Mid(strAux, i + 2, 1))
                        Select Case (nu)
                            Case 0
                            Case 1
                                ' p = i - 1 tells which group this is: 6 for units, where 'un$'
                                ' later becomes 'uno' or 'una'; 3 for thousands, where masculino
                                ' picks 'un' or 'una'; 0 for millions, always 'un'.
                                p = i - 1
                                Select Case (p)
                                    Case 0
                                        s = "y un " & s
                                    Case 3
                                        If (masculino) Then
                                            s = "y un " & s
                                        Else
                                            s = "y una " & s
                                        End If
                                    Case 6
                                        s = "y un$ " & s
                                End Select
                            Case 2
                                s = "y dos " & s
                            Case 3
                                s = "y tres " & s
                            Case 4
                                s = "y cuatro " & s
                            Case 5
                                s = "y cinco " & s
                            Case 6
                                s = "y seis " & s
                            Case 7
                                s = "y siete " & s
                            Case 8
                                s = "y ocho " & s
                            Case 9
                                s = "y nueve " & s
                        End Select
                        ' nd is the tens digit; 1 and 2 never reach here because np 0 to 19
                        ' already covers them, and 0 adds no word.
                        nd = CInt(Mid(strAux, i + 1, 1))
                        Select Case (nd)
                            Case 0
                            Case 3
                                s = "treinta " & s
                            Case 4
                                s = "cuarenta " & s
                            Case 5
                                s = "cincuenta " & s
                            Case 6
                                s = "sesenta " & s
                            Case 7
                                s = "setenta " & s
                            Case 8
                                s = "ochenta " & s
                            Case 9
                                s = "noventa " & s
                        End Select
                End Select
                ' A units word built as 'y ...' with no tens before it loses the leading 'y ': for
                ' 5, 'y cinco ' becomes 'cinco '.
                If (Left(s, 1) = "y") Then
                    s = Mid(s, 3, Len(s) - 2)
                End If
                n = CInt(Mid(strAux, i, 1))
                Select Case (n)
                    Case 0
                    Case 1
                        ' One hundred exactly is 'cien'; with any tens or units it is 'ciento', so
                        ' 100 gives 'Cien' and 101 gives 'Ciento uno'.
                        If (CInt(Mid(strAux, i + 1, 2)) = 0) Then
                            s = "cien " & s
                        Else
                            s = "ciento " & s
                        End If
                    Case 2
                        ' The '$s' ending becomes 'os' or 'as' by masculino, giving 'doscientos'
                        ' or 'doscientas'.
                        s = "doscient$s " & s
                    Case 3
                        s = "trescient$s " & s
                    Case 4
                        s = "cuatrocient$s " & s
                    Case 5
                        s = "quinient$s " & s
                    Case 6
                        s = "seiscient$s " & s
                    Case 7
                        s = "setecient$s " & s
                    Case 8
                        s = "ochocient$s " & s
                    Case 9
                        s = "novecient$s " & s
                End Select
            End If
            If (Left(s, 1) = "y") Then
                s = Mid(s, 3, Len(s) - 2)
            End If
            ' Scale words are added after a group is spelled and before the next, higher group is
            ' read, so they land between the two: 'millón' when the top group is exactly 1,
            ' 'millones' for any other non-zero top group, and 'mil' whenever the thousands group
            ' is not zero.
            If (i = 4) Then
                If (CInt(Left(strAux, 3)) = 1) Then
                    s = "millón " & s
                ElseIf (CInt(Left(strAux, 3)) <> 0) Then
                    s = "millones " & s
                End If
            ElseIf (i = 7) Then
                If (CInt(Mid(strAux, 4, 3)) = 1) Then
                    s = "mil " & s
                ElseIf (CInt(Mid(strAux, 4, 3)) <> 0) Then
                    s = "mil " & s
                End If
            End If
            ' The millions group is always spelled masculine ('doscientos millones'), so masculino
            ' is forced on before its '$' endings are replaced; the lower groups were already
            ' replaced in earlier passes.
            If (i = 1) Then
                masculino = True
            End If
            p = 1
            ' Each '$' left in the text is swapped for 'o' or 'a', one per turn, until none
            ' remain.
            While p <> 0
                p = InStr(s, "$")
                If (p <> 0) Then
                    str1 = Left(s, p - 1)
                    str2 = Right(s, Len(s) - p)
                    If (masculino) Then
                        s = str1 & "o" & str2
                    Else
                        s = str1 & "a" & str2
                    End If
                End If
            End While
            i = i - 3
        Loop
        ' 'un mil' and 'una mil' are reduced to 'mil'. Traced for 1000: the units pass adds 'mil
        ' ', the thousands pass puts 'un ' in front, and this step leaves 'mil ', returned as
        ' 'Mil'.
        If (Left(s, 7) = "un mil ") Then
            s = Right(s, Len(s) - 3)
        ElseIf (Left(s, 8) = "una mil ") Then
            s = Right(s, Len(s) - 4)
        End If
        ' Only the first letter is upper-cased, and the trailing space left by the word building
        ' is trimmed.
        Return Trim(UCase(Left(s, 1)) & Right(s, Len(s) - 1))
    End Function

    ''' <summary>
    ''' ConvertirNumeroALetra
    ''' </summary>
    ''' <param name="number">Number</param>
    ''' <param name="Decimales">Decimales</param>
    ''' <param name="masculino">Masculino</param>
    ''' <param name="medida1">Medida1</param>
    ''' <param name="medida2">Medida2</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CNtoL(ByVal number As Double, ByVal Decimales As Integer, ByVal masculino As Boolean, ByVal medida1 As String, ByVal medida2 As String) As String
        ' Spells a number as integer words, medida1, 'con', decimal words, medida2. The digits
        ' after the separator are cut to Decimales and right-padded with zeros so they read as a
        ' count of 10^Decimales parts: 12.5 with Decimales 2 gives 'Doce' plus medida1, 'con', and
        ' 'cincuenta' plus medida2. A whole number returns the integer words and medida1 only,
        ' with no 'con' part and no medida2.
        Dim s As String
        Dim numero As String = CStr(number)
        Dim correcto As Boolean
        Dim formato, entero, [decimal] As String
        Dim n As Integer = 0
        'Obtenemos la posición del separador decimal
        n = InStr(numero, ".")
        If n = 0 Then
            n = InStr(numero, ",")
        End If
        'Si tiene decimales...
        If n Then
            formato = "0." & StrDup(Decimales, "#")
            numero = Format(number, formato)
            'Extraemos la parte entera y decimal
            entero = Left(numero, n - 1)
            [decimal] = Right(numero, numero.Length - n)
            ' Digits beyond Decimales are cut here, then short fractions are padded: with
            ' Decimales 2 the '5' of 12.5 becomes '50', read as fifty.
            [decimal] = Left([decimal], Decimales)

            'Rellenamos con 0 si tiene menos decimales que los requeridos...
            While (Len([decimal]) < Decimales)
                [decimal] = [decimal] & "0"
            End While
            entero = NumberToString(ValCDbl(entero), masculino)
            If Not medida1 = "" Then entero = entero & " " & medida1
            [decimal] = NumberToString(ValCDbl([decimal]), masculino)
            ' Lower-cased because NumberToString capitalises its first letter, and this part sits
            ' in the middle of the sentence.
            [decimal] = LCase([decimal])
            If Not medida2 = "" Then [decimal] = [decimal] & " " & medida2

            numero = entero & " con " & [decimal]
            Return numero
        Else
            'No hay decimales
            numero = NumberToString(number, masculino)

            If Not medida1 = "" Then numero = numero & " " & medida1
            Return numero
        End If
    End Function

    Public Sub Mensaje(ByVal Visible As Boolean)
        ' Shows the message window non-modally or closes it; a closed default instance is
        ' disposed, so the next Show creates a fresh window.
        If Visible = True Then
            frmFraMensaje.Show()
        Else
            frmFraMensaje.Close()
        End If
    End Sub
    ''' <summary>
    ''' Procedimiento para abrir la Base de datos
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Sub AbrirBaseDatos()
        ' The default-row sections follow one pattern: select rows by a fixed name, build commands
        ' with MySqlCommandBuilder, load schema and rows, insert the default row when none exists,
        ' Update, then clear and refill so Rows(0) carries the values the database assigned, such
        ' as the id, and copy that row into the default record. Each section has its own Try, so a
        ' failure skips only that section without any message, leaving its record unfilled or
        ' part-filled. Family and VAT run before the product because the default product takes
        ' regFamdef.Fam_Id and regIvadef.Iva_Id.
        Dim conn As MySqlConnection

        Dim strSQL As String
        Dim dAd As MySqlDataAdapter
        Dim cmd As MySqlCommandBuilder
        Dim dSet As DataSet
        Dim datRow As DataRow
        'Conexión con la base de datos
        Try
            ' One DataSet serves every section; the cleanup blocks empty it between sections so
            ' the same table names can be filled again.
            dSet = New System.Data.DataSet()
            Try
                'Abrimos la tabla de empresa para ver si hay datos

                strSQL = "SELECT * FROM Empresa"
                dAd = New MySqlDataAdapter(strSQL, myConn)

                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()

                ' FillSchema first gives the table its column types, key and defaults, which
                ' NewRow below relies on.
                dAd.FillSchema(dSet, SchemaType.Source, "Empresa")
                dAd.Fill(dSet, "Empresa")

                ' An empty Empresa table gets a sample company row, with YearConta set to the
                ' current year.
                If dSet.Tables("Empresa").Rows.Count = 0 Then
                    datRow = dSet.Tables("Empresa").NewRow()
                    AñoEjer = Now.Year
                    With datRow
                        .Item("Cuenta") = "Empresa Ejemplo Ap1 Ap2"
                        .Item("Nombre") = "Empresa Ejemplo"
                        .Item("Apellido1") = "Ap1"
                        .Item("Apellido2") = "Ap2"
                        .Item("Direccion") = "Avda. de La Rioja, s/n"
                        .Item("CodPostal") = "26004"
                        .Item("Poblacion") = "LOGROÑO"
                        .Item("Provincia") = "LA RIOJA"
                        .Item("NIF") = "72777888R"
                        .Item("Telefono1") = "941 111 222"
                        .Item("Telefono2") = "941 222 333"
                        .Item("WWW") = "Empresa.com"
                        .Item("Email") = "info@empresa.como"
                        .Item("Banco") = ""
                        .Item("BIC") = ""
                        .Item("IBAN") = ""
                        .Item("EmpAsJuridica") = False
                        .Item("Ret") = 0
                        .Item("YearConta") = AñoEjer
                    End With
                    dSet.Tables("Empresa").Rows.Add(datRow)
                    ' Update inserts the row; clearing and refilling reads it back with the values
                    ' the database filled in, such as Emp_Id, before Rows(0) is copied.
                    dAd.Update(dSet, "Empresa")
                    dSet.Tables("Empresa").Rows.Clear()
                    dAd.Fill(dSet, "Empresa")
                    datRow = Nothing
                End If
                ' Values are assigned without Null checks, so a Null in any of these columns
                ' raises an error that ends this section with regEmp only partly filled.
                With dSet.Tables("Empresa").Rows(0)
                    regEmp.Emp_Id = .Item("Emp_Id")
                    regEmp.Cuenta = .Item("Cuenta")
                    regEmp.Nombre = .Item("Nombre")
                    regEmp.Apellido1 = .Item("Apellido1")
                    regEmp.Apellido2 = .Item("Apellido2")
                    regEmp.Direccion = .Item("Direccion")
                    regEmp.CodPostal = .Item("CodPostal")
                    regEmp.Poblacion = .Item("Poblacion")
                    regEmp.Provincia = .Item("Provincia")
                    regEmp.NIF = .Item("NIF")
                    regEmp.Telefono1 = .Item("Telefono1")
                    regEmp.Telefono2 = .Item("Telefono2")
                    regEmp.WWW = .Item("WWW")
                    regEmp.Email = .Item("Email")
                    ' Banco, BIC and IBAN are not loaded from the row; regEmp always holds them
                    ' blank after this call.
                    regEmp.Banco = ""
                    regEmp.BIC = ""
                    regEmp.IBAN = ""
                    regEmp.EmpAsJuridica = .Item("EmpAsJuridica")
                    regEmp.Ret = .Item("Ret")
                    AñoEjer = .Item("YearConta")
                End With
                ' The working date is today's month and day in the stored year; DateSerial rolls
                ' 29 February into 1 March when that year is not a leap year.
                dateEjer = DateSerial(AñoEjer, Now.Month, Now.Day)

            Catch ex As Exception
            End Try
            ' Disposing inside its own Try means a section that failed before creating cmd or dAd
            ' does not stop the next section.
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
                cmd.Dispose()
            Catch ex As Exception
            End Try

            ' The default VAT is looked up by the name 'Exento'; if several rows carry that name,
            ' the first one returned becomes regIvadef.
            Try
                'Definimos el Iva Básico exento
                strSQL = "SELECT * FROM Iva WHERE Nombre = 'Exento'"
                'Abrimos el adaptador para leer los datos
                dAd = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()
                'Leemos el archivo de configuracion
                dAd.FillSchema(dSet, SchemaType.Source, "Iva")
                dAd.Fill(dSet, "Iva")
                'Si no hay datos, preparamos el Iva exento a Cero,
                ' para que se cargue en el  NumDef
                If dSet.Tables("Iva").Rows.Count = 0 Then
                    datRow = dSet.Tables("Iva").NewRow()
                    ' The default rows are internal (Bloq): the record windows neither change nor
                    ' delete them.
                    datRow.Item("Bloq") = True
                    datRow.Item("Nombre") = "Exento"
                    datRow.Item("Iva") = 0
                    datRow.Item("Rec") = 0
                    dSet.Tables("Iva").Rows.Add(datRow)
                    dAd.Update(dSet, "Iva")
                    dSet.Tables("Iva").Rows.Clear()
                    dAd.Fill(dSet, "Iva")
                    datRow = Nothing
                End If
                'Si había datos o los hemos creado, los salvamos en Codigo
                With dSet.Tables("Iva").Rows(0)
                    regIvadef.Iva_Id = .Item("Iva_Id")
                    regIvadef.Nombre = .Item("Nombre")
                    regIvadef.Iva = .Item("iva")
                    regIvadef.Rec = .Item("rec")
                End With
            Catch ex As Exception
            End Try
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
                cmd.Dispose()
            Catch ex As Exception
            End Try
            'Leemos el archivo de iva
            Try
                ' LIva gets every VAT row in the order the server returns them, with no ORDER BY;
                ' only a read is needed, so no command builder is made. With no rows, ReDim to -1
                ' leaves an empty array and the total loops in the invoicing routines simply do
                ' nothing.
                strSQL = "SELECT * FROM Iva"
                'Abrimos el adaptador para leer los datos
                dAd = New MySqlDataAdapter(strSQL, myConn)
                'Leemos el archivo de tipos de iva
                dAd.Fill(dSet, "IVA")
                Dim contador As Integer = 0
                ReDim LIva(dSet.Tables("IVA").Rows.Count - 1)

                For Each datRow In dSet.Tables("IVA").Rows
                    LIva(contador).Iva_Id = datRow.Item("Iva_Id")
                    LIva(contador).Nombre = datRow.Item("Nombre")
                    LIva(contador).Iva = datRow.Item("iva")
                    LIva(contador).Rec = datRow.Item("rec")
                    contador += 1
                Next datRow
            Catch ex As Exception
            End Try
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
            Catch ex As Exception
            End Try

            ' The default payment form is one installment with no extra days; DM is later passed
            ' to DateAdd as its interval string.
            Try
                'Definimos FP Default Contado

                strSQL = "SELECT * FROM FP WHERE Nombre = 'Contado'"
                'Abrimos el adaptador para leer los datos
                dAd = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()
                'Leemos el archivo de configuracion
                dAd.FillSchema(dSet, SchemaType.Source, "FP")
                dAd.Fill(dSet, "FP")
                'Si no hay datos, Creamos Una fra Contado
                If dSet.Tables("FP").Rows.Count = 0 Then
                    datRow = dSet.Tables("FP").NewRow()
                    datRow.Item("Bloq") = True
                    datRow.Item("Nombre") = "Contado"
                    datRow.Item("Plazos") = 1
                    datRow.Item("PDias") = 0
                    datRow.Item("MDias") = 0
                    datRow.Item("DM") = "D"
                    dSet.Tables("FP").Rows.Add(datRow)
                    dAd.Update(dSet, "FP")
                    dSet.Tables("FP").Rows.Clear()
                    dAd.Fill(dSet, "FP")
                    datRow = Nothing
                End If
                'Si había datos o los hemos creado, los salvamos en Codigo
                With dSet.Tables("FP").Rows(0)
                    regFPdef.FP_Id = .Item("FP_Id")
                    regFPdef.Nombre = .Item("Nombre")
                    regFPdef.Plazos = .Item("Plazos")
                    regFPdef.PDias = .Item("PDias")
                    regFPdef.MDias = .Item("MDias")
                    regFPdef.DM = .Item("DM")
                End With
            Catch ex As Exception
            End Try
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
                cmd.Dispose()
            Catch ex As Exception
            End Try
            ' Same pattern for the default income concept; only its id and name are kept.
            Try
                'Definimos Cocepto de Ingreso Defecto
                strSQL = "SELECT * FROM CoIngresos WHERE Nombre = 'Venta de Mercaderias'"
                dAd = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()
                'Leemos el archivo de configuracion
                dAd.FillSchema(dSet, SchemaType.Source, "CoIngresos")
                dAd.Fill(dSet, "CoIngresos")
                'Si no hay datos, Creamos el concepto por defecto
                If dSet.Tables("CoIngresos").Rows.Count = 0 Then
                    datRow = dSet.Tables("CoIngresos").NewRow()
                    datRow.Item("Bloq") = True
                    datRow.Item("Nombre") = "Venta de Mercaderias"
                    dSet.Tables("CoIngresos").Rows.Add(datRow)
                    dAd.Update(dSet, "CoIngresos")
                    dSet.Tables("CoIngresos").Rows.Clear()
                    dAd.Fill(dSet, "CoIngresos")
                    datRow = Nothing
                End If
                'Si había datos o los hemos creado, los salvamos en Codigo
                With dSet.Tables("CoIngresos").Rows(0)
                    regCoIngdef.CoIng_Id = .Item("CoIng_Id")
                    regCoIngdef.Nombre = .Item("Nombre")
                End With
            Catch ex As Exception
            End Try
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
                cmd.Dispose()
            Catch ex As Exception
            End Try

            ' Same pattern for the default expense concept.
            Try
                'Definimos Cocepto de Gastos Defecto
                strSQL = "SELECT * FROM CoGastos WHERE Nombre = 'Compras de Mercaderias'"
                dAd = New MySqlDataAdapter(strSQL, myConn)

                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()
                'Leemos el archivo de configuracion
                dAd.FillSchema(dSet, SchemaType.Source, "CoGastos")
                dAd.Fill(dSet, "CoGastos")
                'Si no hay datos, Creamos el concepto por defecto
                If dSet.Tables("CoGastos").Rows.Count = 0 Then
                    datRow = dSet.Tables("CoGastos").NewRow()
                    datRow.Item("Bloq") = True
                    datRow.Item("Nombre") = "Compras de Mercaderias"
                    dSet.Tables("CoGastos").Rows.Add(datRow)
                    dAd.Update(dSet, "CoGastos")
                    dSet.Tables("CoGastos").Rows.Clear()
                    dAd.Fill(dSet, "CoGastos")
                    datRow = Nothing
                End If
                'Si había datos o los hemos creado, los salvamos en Codigo
                With dSet.Tables("CoGastos").Rows(0)
                    regCoGasdef.CoGas_Id = .Item("CoGas_Id")
                    regCoGasdef.Nombre = .Item("Nombre")
                End With
            Catch ex As Exception
            End Try
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
                cmd.Dispose()
            Catch ex As Exception
            End Try
            ' Default family 'TEXT', whose id the default product row takes.
            Try
                'Definimos Familia Por Defecto en text

                strSQL = "SELECT * FROM Familias WHERE Nombre = 'TEXT'"
                dAd = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()
                'Leemos el archivo de configuracion
                dAd.FillSchema(dSet, SchemaType.Source, "Familias")
                dAd.Fill(dSet, "Familias")
                'Si no hay datos, Creamos Una Familia TEXT
                If dSet.Tables("Familias").Rows.Count = 0 Then
                    datRow = dSet.Tables("Familias").NewRow()
                    datRow.Item("Bloq") = True
                    datRow.Item("Nombre") = "TEXT"
                    dSet.Tables("Familias").Rows.Add(datRow)
                    dAd.Update(dSet, "Familias")
                    dSet.Tables("Familias").Rows.Clear()
                    dAd.Fill(dSet, "Familias")
                    datRow = Nothing
                End If
                'Si había datos o los hemos creado, los salvamos en Codigo
                With dSet.Tables("Familias").Rows(0)
                    regFamdef.Fam_Id = .Item("Fam_Id")
                    regFamdef.Nombre = .Item("Nombre")
                End With

            Catch ex As Exception
            End Try
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
                cmd.Dispose()
            Catch ex As Exception
            End Try
            ' The default product takes its ids from regFamdef and regIvadef; if either earlier
            ' section failed, those hold whatever they held before this call.
            Try
                'Definimos Productos Por Defecto

                strSQL = "SELECT * FROM Productos WHERE Nombre = 'TEXTO'"
                dAd = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()
                'Leemos el archivo de configuracion
                dAd.FillSchema(dSet, SchemaType.Source, "Productos")
                dAd.Fill(dSet, "Productos")
                If dSet.Tables("Productos").Rows.Count = 0 Then
                    datRow = dSet.Tables("Productos").NewRow()
                    datRow.Item("Bloq") = True
                    ' This code has the same nine-character shape ValCodigo produces for 'TXT'
                    ' without a dot.
                    datRow.Item("Codigo") = "TXT000000"
                    datRow.Item("Fam_Id") = regFamdef.Fam_Id
                    datRow.Item("Nombre") = "TEXTO"
                    datRow.Item("Unidades") = 0
                    datRow.Item("Precio") = 0
                    datRow.Item("Dto") = 0
                    datRow.Item("Iva_Id") = regIvadef.Iva_Id
                    dSet.Tables("Productos").Rows.Add(datRow)
                    dAd.Update(dSet, "Productos")
                    dSet.Tables("Productos").Rows.Clear()
                    dAd.Fill(dSet, "Productos")
                    datRow = Nothing
                End If
                'Si había datos o los hemos creado, los salvamos en Codigo
                With dSet.Tables("Productos").Rows(0)
                    regProddef.Prod_Id = .Item("Prod_Id")
                    regProddef.Codigo = .Item("Codigo")
                    regProddef.Fam_Id = .Item("Fam_Id")
                    regProddef.Nombre = .Item("Nombre")
                    regProddef.Unidades = .Item("Unidades")
                    regProddef.Precio = .Item("Precio")
                    regProddef.Dto = .Item("Dto")
                    regProddef.Iva_Id = .Item("Iva_Id")

                End With
            Catch ex As Exception
            End Try
            Try
                dSet.Tables.Clear()
                dAd.Dispose()
                cmd.Dispose()
            Catch ex As Exception
            End Try


        Catch ex As Exception
            ' Reached only for errors outside the inner Try blocks, such as creating the DataSet,
            ' since each section catches its own.
            strSQL = "¡ ERROR !" & vbCrLf & vbCrLf
            strSQL &= "Se ha producido un error al abrir la Base de Datos" & vbCrLf & vbCrLf
            strSQL &= "Puede que los Datos contengan errores."
            MsgBox(strSQL)
        End Try
        ' The adapters leave the connection in the state they found it, so it is open here only if
        ' it was open on entry, and this closes it.
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            dSet.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Public Function FacturarAlbaran(ByRef numAlbaran As Long, _
                                ByRef numFactura As Long, ByVal tipoFecha As FechaFra, _
                                ByVal FechaFactura As Date, ByVal insertTextCli As Boolean, _
                                ByVal insertTextCamp As Boolean, ByVal modifVtos As Boolean, _
                                ByVal insertObs As Boolean) As Boolean
        ' Attaches the delivery note numbered numAlbaran to an invoice and brings the invoice up
        ' to date; returns True only when every step through the receipts finishes, and writes the
        ' invoice number used into numFactura. The invoice is chosen in this order: the one the
        ' note already names in FraNum, the number passed in numFactura (reused if it exists for
        ' the same customer, created if not), or the next free number. When a date is chosen or
        ' moved it is checked against the next higher-numbered invoice, and a conflict stops the
        ' call with a message.
        Dim dSet As DataSet
        Dim dRow As DataRow
        Dim num As Long
        Dim daAlb As MySqlDataAdapter
        Dim dAd As MySqlDataAdapter
        Dim cmd As MySqlCommandBuilder
        Dim strSQL As String
        Dim comando As MySqlCommand
        Dim cmd2 As MySqlCommand
        Dim lineaAlb As Integer
        Dim lineaFra As Integer
        Dim yaExisteFac As Boolean

        Dim numFra As Long

        'Datos necesarios del Albaran
        Dim rAlb As New datAlb
        Dim rFra As New datFra
        Dim noFactura As Boolean
        Dim Blanco As String
        Dim Error1 As Boolean
        Dim numAux As String
        Dim Detalle As String
        Dim Avisos As String

        'Variables auxiliares  Importes y bases
        Dim numFact As Integer
        Dim impor As Double
        Dim cuotaIva As Double
        Dim total As Double
        Dim totalBase As Double
        Dim totalIva As Double
        Dim totalRec As Double
        Dim importe As Double
        Dim tipoIva As Integer
        Dim plazos As Integer

        'Variables Cabecera-Detalle frasCFra y CDFra
        Dim daCFra As MySqlDataAdapter
        Dim dACDFra As MySqlDataAdapter
        Dim numCFraID As Long
        Dim numLineaFra As Integer
        Dim datFP As New datFP
        Dim dARec As MySqlDataAdapter

        Dim NumIni As Integer
        Dim NumF As Integer
        Dim hayFac As Boolean
        Dim ultFecha As Date
        Dim sql3 As String
        Dim UltFac As Long

        Dim nplazo As Integer
        Dim tplazo As Integer
        Dim BRec As Single
        Dim Crec As Single

        Dim Error2 As Boolean
        Dim fechaRef As Date

        Dim ubicaAnt As Boolean

        Try
            dSet = New DataSet

            'COMPROBACION DEL ALBARAN(NumDef)
            'Obtenemos los datos del Albaran
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            strSQL = "SELECT * FROM Albaranes WHERE Numero = " & numAlbaran.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.Fill(dSet, "Albaranes")
            'Si no no existe da error
            If dSet.Tables("Albaranes").Rows.Count = 0 Then
                MsgBox("El Albaran no existe")
                daAlb.Dispose()
                ' Each table is removed from the shared DataSet after use so the same name can be
                ' filled again later in the call.
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
                GoTo salir
            End If
            'Leemos el archivo de Albaranes
            With dSet.Tables("Albaranes").Rows(0)
                ' Values are cast without Null checks except the remarks, which ValString turns
                ' into empty text, so a Null in these columns ends the call through the outer
                ' Catch with False.
                rAlb.Alb_Id = .Item("Alb_Id")
                rAlb.numero = .Item("Numero")
                rAlb.fecha = .Item("Fecha")
                rAlb.Cl_Id = .Item("Cl_Id")
                rAlb.ObservAlb = ValString(.Item("ObservAlb"), 0, "")
                rAlb.ObservAlbImpr = ValString(.Item("ObservAlbImpr"), 0, "")
                rAlb.ObservFra = ValString(.Item("ObservFra"), 0, "")
                rAlb.FP_Id = .Item("FP_Id")
                rAlb.RIva_Id = .Item("RIva_Id")
                rAlb.FraNum = .Item("FraNum")
            End With

            ' noFactura True means the note has never been invoiced; only then is the heading line
            ' 'Albaran n de fecha' added below, so re-invoicing a note does not add a second
            ' heading.
            noFactura = True
            If rAlb.FraNum > 0 Then
                numFra = rAlb.FraNum
                noFactura = False
            End If

            'Liberamos los datos del Albaran
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try
            'COMPROBACION SI EL ALBARAN YA ESTA FACTURADO

            'Si el albaran esta facturado (rFra.Alb_Id > 0), salimos si la factura no existe 

            If numFra > 0 Then
                ' A note that names an invoice which no longer exists, or whose customer differs
                ' from the note's, stops the call with a message.
                strSQL = "SELECT * FROM Facturas WHERE Numero = " & numFra.ToString
                daAlb = New MySqlDataAdapter(strSQL, myConn)
                daAlb.Fill(dSet, "Facturas")
                If dSet.Tables("Facturas").Rows.Count = 0 Then
                    Avisos = "El Albaran " & numAlbaran & vbCr
                    Avisos &= " está facturado a la factura " & numFra & vbCr
                    Avisos &= "Error : La Factura no se encuentra."
                    MsgBox(Avisos)
                    daAlb.Dispose()
                    If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
                    GoTo salir
                End If
                'Leemos la Factura existente
                With dSet.Tables("Facturas").Rows(0)
                    rFra.Fra_Id = .Item("Fra_Id")
                    rFra.numero = numFra
                    rAlb.FraNum = numFra
                    rFra.fecha = .Item("Fecha")
                    rFra.FP_Id = .Item("FP_Id")
                    rFra.Cl_Id = .Item("Cl_Id")
                    rFra.RIva_Id = .Item("RIva_Id")
                End With

                If Not rFra.Cl_Id = rAlb.Cl_Id Then
                    MsgBox("Error : El Cliente del Albaran y la Factura no coinciden")
                    GoTo salir
                End If
                ' A note dated after its invoice can pull the invoice date forward only while it
                ' stays before the date of the next-numbered invoice; with no higher invoice the
                ' note date is taken.
                If rAlb.fecha > rFra.fecha Then
                    strSQL = "SELECT Fecha FROM Facturas WHERE Numero > " & numFra.ToString & " ORDER BY Numero LIMIT 1"
                    dARec = New MySqlDataAdapter(strSQL, myConn)
                    dARec.Fill(dSet, "Fecha")
                    If dSet.Tables("Fecha").Rows.Count = 0 Then
                        rFra.fecha = rAlb.fecha
                    Else
                        ultFecha = dSet.Tables("Fecha").Rows(0).Item("Fecha")
                        If rAlb.fecha < ultFecha Then
                            rFra.fecha = rAlb.fecha
                        Else
                            Avisos = "Error : Albaran " & numAlbaran & vbCr
                            Avisos &= "La fecha es posterior a la fecha de la factura siguiente." & vbCr
                            MsgBox(Avisos)
                            GoTo salir
                        End If
                    End If
                    dARec.Dispose()
                End If

                Try
                    daAlb.Dispose()
                    If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
                    If Not IsNothing(dSet.Tables("Fecha")) Then dSet.Tables.Remove("Fecha")
                Catch ex As Exception
                End Try
            End If
            'FIN COMPROBACION SI EL ALBARAN YA ESTA FACTURADO

            'COMPROBAR EL NÚMERO ASIGNADO A LA FACTURA
            '4º) Comprobar el numero de la factura
            If numFra = 0 And numFactura > 0 Then
                'preguntamos si ya existe la factura
                strSQL = "SELECT * FROM Facturas WHERE Numero = " & numFactura.ToString
                ' Reached for a note not yet invoiced when the caller names an invoice number: if
                ' no invoice has that number it is created below, otherwise the existing one is
                ' reused after the customer check.
                daAlb = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(daAlb)
                daAlb.UpdateCommand = cmd.GetUpdateCommand()
                daAlb.InsertCommand = cmd.GetInsertCommand()
                daAlb.DeleteCommand = cmd.GetDeleteCommand()
                daAlb.FillSchema(dSet, SchemaType.Source, "Facturas")
                daAlb.Fill(dSet, "Facturas")
                If dSet.Tables("Facturas").Rows.Count = 0 Then
                    'Creamos la Cabecera de la Factura
                    numFra = numFactura
                    rFra.numero = numFactura
                    rFra.fecha = rAlb.fecha
                    rFra.FP_Id = rAlb.FP_Id
                    rFra.Cl_Id = rAlb.Cl_Id
                    rFra.RIva_Id = rAlb.RIva_Id
                    ' Date of the new invoice: FechaAlbaran takes the note date; FechaIntro takes
                    ' the later of the note date and FechaFactura; anything else takes the later
                    ' of the note date and the latest invoice date, or the note date when that
                    ' query fails, as on an empty table where Max returns Null.
                    If tipoFecha = FechaFra.FechaAlbaran Then
                        rFra.fecha = rAlb.fecha
                    ElseIf tipoFecha = FechaFra.FechaIntro Then
                        If rAlb.fecha > FechaFactura Then rFra.fecha = rAlb.fecha Else rFra.fecha = FechaFactura
                    Else
                        strSQL = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
                        comando = New MySqlCommand(strSQL, myConn)
                        Try
                            ultFecha = comando.ExecuteScalar()
                            If rAlb.fecha > ultFecha Then
                                rFra.fecha = rAlb.fecha
                            Else
                                rFra.fecha = ultFecha
                            End If
                        Catch ex As Exception
                            rFra.fecha = rAlb.fecha
                        End Try
                        comando.Dispose()
                    End If
                    'Comprobar la fecha si es mayor que la siguiente factura
                    strSQL = "SELECT Min(Fecha) AS MaxFecha FROM Facturas WHERE Numero > " & numFra.ToString
                    comando = New MySqlCommand(strSQL, myConn)
                    Try
                        ultFecha = comando.ExecuteScalar()
                        If rFra.fecha > ultFecha Then
                            Avisos = "Error : Albaran " & ValCDbl(numAlbaran) & vbCr
                            Avisos &= "La fecha es posterior a la fecha de la siguiente factura." & vbCr
                            MsgBox(Avisos)
                            dSet.Tables.Clear()
                            GoTo salir1
                        End If
                    Catch ex As Exception
                    End Try
                    'Comprobamos la fecha para la fecha anterior
                    comando.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas WHERE Numero < " & numFra.ToString
                    Try
                        ultFecha = comando.ExecuteScalar()
                        If rFra.fecha < ultFecha Then rFra.fecha = ultFecha
                    Catch ex As Exception
                    End Try
                    comando.Dispose()

                    dRow = dSet.Tables("Facturas").NewRow()
                    dRow.Item("Numero") = rFra.numero
                    dRow.Item("Fecha") = rFra.fecha
                    dRow.Item("Cl_Id") = rFra.Cl_Id
                    dRow.Item("FP_Id") = rFra.FP_Id
                    dRow.Item("RIva_Id") = rFra.RIva_Id
                    dRow.Item("Sel") = False
                    dRow.Item("Impr") = False
                    dRow.Item("Conta") = False
                    ' No withholding: the invoice readers cast Ret and ImpRet without a Null check.
                    dRow.Item("Ret") = 0
                    dRow.Item("ImpRet") = 0
                    ' With insertObs the note's invoice remarks go into the new header's
                    ' ObservFraImpr.
                    If insertObs Then dRow.Item("ObservFraImpr") = rAlb.ObservFra
                    dSet.Tables("Facturas").Rows.Add(dRow)
                    daAlb.Update(dSet, "Facturas")
                    dRow = Nothing

                    ' The new Fra_Id is read back by number, which assumes invoice numbers are
                    ' unique.
                    strSQL = "SELECT Fra_Id FROM Facturas WHERE Numero = " & numFra.ToString
                    comando = New MySqlCommand(strSQL, myConn)
                    numCFraID = comando.ExecuteScalar

                    comando.Dispose()

                    rFra.Fra_Id = numCFraID
                    ' yaExisteFac is set only where this call creates the invoice, so campaign
                    ' lines are added to new invoices and never repeated on existing ones.
                    yaExisteFac = True
                Else
                    numFra = numFactura
                    rFra.numero = numFactura
                    With dSet.Tables("Facturas").Rows(0)
                        rFra.Fra_Id = .Item("Fra_Id")
                        rAlb.FraNum = numFra
                        rFra.fecha = .Item("Fecha")
                        rFra.FP_Id = .Item("FP_Id")
                        rFra.Cl_Id = .Item("Cl_Id")
                        rFra.RIva_Id = .Item("RIva_Id")
                    End With

                    If Not rFra.Cl_Id = rAlb.Cl_Id Then
                        MsgBox("Error : El Cliente del Albaran y la Factura no coinciden")
                        GoTo salir
                    End If
                    ' On an existing invoice the date can move forward to a later note date if
                    ' that stays on or before the next-numbered invoice's date, and here the new
                    ' date is written back; if the bound query fails, the note date is used.
                    If rAlb.fecha > rFra.fecha Then
                        strSQL = "SELECT Min(Fecha) AS MaxFecha FROM Facturas WHERE Numero > " & numFra.ToString
                        comando = New MySqlCommand(strSQL, myConn)
                        Try
                            ultFecha = comando.ExecuteScalar()
                            If rAlb.fecha <= ultFecha Then
                                rFra.fecha = rAlb.fecha
                            Else
                                Avisos = "Error : Albaran " & ValCDbl(numAlbaran) & vbCr
                                Avisos &= "La fecha es posterior a la fecha de la siguiente factura." & vbCr
                                MsgBox(Avisos)
                                dSet.Tables.Clear()
                                GoTo salir1
                            End If
                        Catch ex As Exception
                            rFra.fecha = rAlb.fecha
                        End Try
                        comando.Dispose()
                        dSet.Tables("Facturas").Rows(0).Item("Fecha") = rFra.fecha
                        daAlb.Update(dSet, "Facturas")
                    End If
                End If
                Try
                    cmd.Dispose()
                    daAlb.Dispose()
                    dSet.Tables.Clear()
                Catch ex As Exception
                End Try
            End If
            '5º) Tercera opcion Numero Automatico
            If numFra = 0 Then
                ' Automatic numbering: the count comes first because Max on an empty table returns
                ' Null. The new number is the highest plus one, so 57 gives 58, and the date may
                ' not be earlier than the latest invoice date; with no invoices the floor is 1
                ' January of the current year, built as text and converted with the current
                ' culture.
                strSQL = "SELECT count(Fra_Id) AS MaxNumero FROM Facturas"
                comando = New MySqlCommand(strSQL, myConn)
                NumF = ValCDbl(comando.ExecuteScalar())
                If NumF > 0 Then
                    'Existen facturas, obtenemos el maximo y el maximo numero y fecha
                    comando.CommandText = "SELECT Max(Numero) AS MaxNumero FROM Facturas"
                    NumIni = CLng(comando.ExecuteScalar())
                    comando.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
                    ultFecha = comando.ExecuteScalar()
                    comando.Dispose()
                Else
                    NumIni = 0
                    ultFecha = "01/01/" & Now.Year.ToString
                End If

                numFra = NumIni + 1

                ' Each option takes the later of its candidate and that floor: FechaAlbaran and
                ' the default use the note date, FechaIntro uses FechaFactura, so a note dated
                ' before the latest invoice is invoiced on the latest invoice's date.
                If tipoFecha = FechaFra.FechaAlbaran Then
                    If rAlb.fecha > ultFecha Then
                        rFra.fecha = rAlb.fecha
                    Else
                        rFra.fecha = ultFecha
                    End If
                Else
                    If tipoFecha = FechaFra.FechaIntro Then
                        If FechaFactura > ultFecha Then
                            rFra.fecha = FechaFactura
                        Else
                            rFra.fecha = ultFecha
                        End If
                    Else
                        If rAlb.fecha > ultFecha Then
                            rFra.fecha = rAlb.fecha
                        Else
                            rFra.fecha = ultFecha
                        End If
                    End If
                End If

                rFra.numero = numFra
                rFra.Cl_Id = rAlb.Cl_Id
                rFra.FP_Id = rAlb.FP_Id
                rFra.RIva_Id = rAlb.RIva_Id
                ' Fra_Id = 0 selects no rows; the query only gives the adapter a schema and
                ' commands for inserting the new header.
                strSQL = "SELECT * FROM Facturas WHERE Fra_Id = 0"
                daAlb = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(daAlb)
                daAlb.UpdateCommand = cmd.GetUpdateCommand()
                daAlb.InsertCommand = cmd.GetInsertCommand()
                daAlb.DeleteCommand = cmd.GetDeleteCommand()
                daAlb.FillSchema(dSet, SchemaType.Source, "Facturas")
                daAlb.Fill(dSet, "Facturas")
                dRow = dSet.Tables("Facturas").NewRow()
                dRow.Item("Numero") = rFra.numero
                dRow.Item("Fecha") = rFra.fecha
                dRow.Item("Cl_Id") = rFra.Cl_Id
                dRow.Item("FP_Id") = rFra.FP_Id
                dRow.Item("RIva_Id") = rFra.RIva_Id
                dRow.Item("Sel") = False
                dRow.Item("Impr") = False
                dRow.Item("Conta") = False
                ' No withholding: the invoice readers cast Ret and ImpRet without a Null check.
                dRow.Item("Ret") = 0
                dRow.Item("ImpRet") = 0
                If insertObs Then dRow.Item("ObservFraImpr") = rAlb.ObservFra
                dSet.Tables("Facturas").Rows.Add(dRow)
                daAlb.Update(dSet, "Facturas")
                dRow = Nothing

                strSQL = "SELECT Fra_Id FROM Facturas WHERE Numero = " & numFra.ToString
                comando = New MySqlCommand(strSQL, myConn)
                numCFraID = comando.ExecuteScalar
                comando.Dispose()
                rFra.Fra_Id = numCFraID
                yaExisteFac = True

                'Liberar
                Try
                    cmd.Dispose()
                    daAlb.Dispose()
                    If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
                Catch ex As Exception
                End Try
            End If
            ' The caller gets the number actually used back through the ByRef argument.
            numFactura = numFra
            'Preparar los detalles del Albaran para mover a la factura
            If noFactura = True Then
                'Inserta una linea para incluir el numero del albaran si la factura se hace en diferido
                'de esta forma los albaranes se ordenan en el listado de facturas impresas
                strSQL = "UPDATE Detalles SET LineaAlb = LineaAlb + 1 WHERE Alb_Id = " & rAlb.Alb_Id.ToString
                comando = New MySqlCommand(strSQL, myConn)
                comando.ExecuteNonQuery()
                comando.Dispose()

                'Insertar la linea de Texto de Albaran
                Detalle = "Albaran " & rAlb.numero.ToString & " de " & rAlb.fecha
                ' The heading is added through an adapter over the note's lines, with hand-written
                ' commands whose parameters take their values from the new row's columns.
                strSQL = "SELECT * FROM Detalles WHERE Alb_Id = " & rAlb.Alb_Id.ToString
                dAd = New MySqlDataAdapter(strSQL, myConn)
                cmd2 = New MySqlCommand()
                cmd2.Connection = myConn

                ' Each parameter is tied to a DataTable column through its source-column name,
                ' which is how Update fills it from the row being written.
                cmd2.CommandText = "UPDATE Detalles SET LineaAlb = ?, LineaFra = ?, Fam_Id = ?, Prod_Id = ?, " & _
                "Concepto = ?, Unidades = ?, Precio = ?, Dto = ?, Importe = ?, Iva_Id = ?, Fra_Id = ?, Alb_Id = ?, Doc = ? " & _
                "WHERE Det_Id = ?"
                cmd2.Parameters.Add("LineaAlb", MySqlDbType.Int32, 0, "LineaAlb")
                cmd2.Parameters.Add("LineaFra", MySqlDbType.Int32, 0, "LineaFra")
                cmd2.Parameters.Add("Fam_Id", MySqlDbType.Int32, 0, "Fam_Id")
                cmd2.Parameters.Add("Prod_Id", MySqlDbType.Int32, 0, "Prod_Id")
                cmd2.Parameters.Add("Concepto", MySqlDbType.VarChar, 50, "Concepto")
                cmd2.Parameters.Add("Unidades", MySqlDbType.Float, 0, "Unidades")
                cmd2.Parameters.Add("Precio", MySqlDbType.Double, 0, "Precio")
                cmd2.Parameters.Add("Dto", MySqlDbType.Int32, 0, "Dto")
                cmd2.Parameters.Add("Importe", MySqlDbType.Double, 0, "Importe")
                cmd2.Parameters.Add("Iva_Id", MySqlDbType.Int32, 0, "Iva_Id")
                cmd2.Parameters.Add("Fra_Id", MySqlDbType.Int32, 0, "Fra_Id")
                cmd2.Parameters.Add("Alb_Id", MySqlDbType.Int32, 0, "Alb_Id")
                cmd2.Parameters.Add("Doc", MySqlDbType.VarChar, 1, "Doc")
                cmd2.Parameters.Add("Det_Id", MySqlDbType.Int32, 0, "Det_Id")

                dAd.UpdateCommand = cmd2
                comando = New MySqlCommand()
                comando.Connection = myConn
                comando.CommandText = "INSERT INTO Detalles (LineaAlb, LineaFra, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, " & _
                                      "Iva_Id, Fra_Id, Alb_Id, Doc) " & _
                                      "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                comando.Parameters.Add(" LineaAlb", MySqlDbType.Int32, 0, "LineaAlb")
                comando.Parameters.Add("LineaFra", MySqlDbType.Int32, 0, "LineaFra")
                comando.Parameters.Add("Fam_Id", MySqlDbType.Int32, 0, "Fam_Id")
                comando.Parameters.Add("Prod_Id", MySqlDbType.Int32, 0, "Prod_Id")
                comando.Parameters.Add("Concepto", MySqlDbType.VarChar, 50, "Concepto")
                comando.Parameters.Add("Unidades", MySqlDbType.Float, 0, "Unidades")
                comando.Parameters.Add("Precio", MySqlDbType.Double, 0, "Precio")
                comando.Parameters.Add("Dto", MySqlDbType.Int32, 0, "Dto")
                comando.Parameters.Add("Importe", MySqlDbType.Double, 0, "Importe")
                comando.Parameters.Add("Iva_Id", MySqlDbType.Int32, 0, "Iva_Id")
                comando.Parameters.Add("Fra_Id", MySqlDbType.Int32, 0, "Fra_Id")
                comando.Parameters.Add("Alb_Id", MySqlDbType.Int32, 0, "Alb_Id")
                comando.Parameters.Add("Doc", MySqlDbType.VarChar, 1, "Doc")
                dAd.InsertCommand = comando

                Dim cmd3 As New MySqlCommand
                cmd3.Connection = myConn
                cmd3.CommandText = "DELETE FROM Detalles WHERE Det_Id = ?"
                cmd3.Parameters.Add("Det_Id", MySqlDbType.Int32, 0, "Det_Id")
                dAd.DeleteCommand = cmd3

                dAd.FillSchema(dSet, SchemaType.Source, "Detalles")
                dAd.Fill(dSet, "Detalles")
                dRow = dSet.Tables("Detalles").NewRow()
                dRow.Item("LineaFra") = 1
                dRow.Item("LineaAlb") = 1
                dRow.Item("Doc") = "F"
                dRow.Item("Fam_Id") = 1
                dRow.Item("Prod_Id") = 1
                dRow.Item("Concepto") = Detalle
                dRow.Item("Alb_Id") = rAlb.Alb_Id
                dRow.Item("Fra_Id") = rFra.Fra_Id
                dRow.Item("Iva_Id") = 1
                dSet.Tables("Detalles").Rows.Add(dRow)
                dAd.Update(dSet, "Detalles")
                Try
                    dRow = Nothing

                    dAd.Dispose()
                    If Not IsNothing(dSet.Tables("Detalles")) Then dSet.Tables.Remove("Detalles")
                Catch ex As Exception
                End Try
            End If

            If yaExisteFac Then
                ' Campaign lines get provisional LineaFra values starting at the current maximum;
                ' the renumbering passes below rewrite them, and since these lines have no Alb_Id
                ' the second pass places them after the note lines.
                If insertTextCamp Then
                    'INSERTAR UNA LINEA DE TEXTO FIJO CON LA CAMPAÑA SI EXISTE.
                    'LA LINEA QUEDARA AL PRINCIPIO DE LA FACTURA Y ANTES DE LAS LINEAS DE ALBARAN
                    'Obtenemos el numLineaFra para poner el texto fijo al principio de la factura
                    strSQL = "SELECT Max(LineaFra) AS MaxNumero FROM Detalles WHERE Fra_Id = " & rFra.Fra_Id.ToString
                    comando = New MySqlCommand(strSQL, myConn)
                    ' ValCDbl turns the Null maximum of an invoice without lines into 0.
                    NumIni = ValCDbl(comando.ExecuteScalar())
                    comando.Dispose()

                    strSQL = "SELECT * FROM Detalles WHERE Fra_Id = " & rFra.Fra_Id.ToString
                    dARec = New MySqlDataAdapter(strSQL, myConn)
                    cmd = New MySqlCommandBuilder(dARec)
                    dARec.UpdateCommand = cmd.GetUpdateCommand()
                    dARec.InsertCommand = cmd.GetInsertCommand()
                    dARec.DeleteCommand = cmd.GetDeleteCommand()
                    dARec.FillSchema(dSet, SchemaType.Source, "Detalles")
                    dARec.Fill(dSet, "Detalles")

                    strSQL = "SELECT * FROM CFra"
                    daCFra = New MySqlDataAdapter(strSQL, myConn)
                    daCFra.Fill(dSet, "CFra")
                    strSQL = "SELECT * FROM CDFra WHERE CFra_Id = 0"
                    dACDFra = New MySqlDataAdapter(strSQL, myConn)
                    dACDFra.FillSchema(dSet, SchemaType.Source, "CDFra")

                    ' Lines are copied from every CFra header whose Doc is 'F' or 'T', in Linea
                    ' order, and written with one Update per header.
                    If dSet.Tables("CFra").Rows.Count > 0 Then
                        'Pasamos todas las cabeceras válidas
                        For Each dRow In dSet.Tables("CFra").Rows
                            Detalle = ValString(dRow.Item("Doc"), 0, "")
                            If Detalle = "F" Or Detalle = "T" Then
                                numCFraID = dRow.Item("CFra_Id")
                                ' The CDFra table is emptied before each refill so one header's
                                ' lines are not copied again under the next.
                                dSet.Tables("CDFra").Rows.Clear()
                                strSQL = "SELECT * FROM CDFra WHERE CFra_Id = " & numCFraID.ToString & " ORDER BY Linea"
                                dACDFra.SelectCommand.CommandText = strSQL
                                dACDFra.Fill(dSet, "CDFra")
                                If dSet.Tables("CDFra").Rows.Count > 0 Then
                                    'Pasamos las lineas de detalle de todas las facturas validas ==> NO estén eliminadas
                                    For Each dRow1 As DataRow In dSet.Tables("CDFra").Rows
                                        dRow = dSet.Tables("Detalles").NewRow()
                                        dRow.Item("LineaAlb") = 0
                                        dRow.Item("LineaFra") = NumIni
                                        dRow.Item("Fam_Id") = dRow1.Item("Fam_Id")
                                        dRow.Item("Prod_Id") = dRow1.Item("Prod_Id")
                                        dRow.Item("Concepto") = dRow1.Item("Concepto")
                                        dRow.Item("Unidades") = dRow1.Item("Unidades")
                                        dRow.Item("Precio") = dRow1.Item("Precio")
                                        dRow.Item("Dto") = dRow1.Item("Dto")
                                        dRow.Item("Importe") = dRow1.Item("Importe")
                                        dRow.Item("Iva_Id") = dRow1.Item("Iva_Id")
                                        dRow.Item("Fra_Id") = rFra.Fra_Id
                                        dRow.Item("Doc") = "F"
                                        dSet.Tables("Detalles").Rows.Add(dRow)
                                        NumIni = NumIni + 1
                                    Next dRow1
                                    dARec.Update(dSet, "Detalles")
                                End If
                            End If
                        Next dRow
                    End If
                    Try
                        dSet.Tables.Clear()
                        dARec.Dispose()
                        daCFra.Dispose()
                        dACDFra.Dispose()
                    Catch ex As Exception
                    End Try

                End If

            End If
            'MOVER EL RESTO DE LINEAS
            'Actualizamos el Albaran
            strSQL = "UPDATE Albaranes SET FraNum = " & numFra.ToString
            ' The link is written on both sides: FraNum on the note holds the invoice number,
            ' Fra_Id on its lines holds the invoice id. QuitFacturarAlbaran and the Eliminar
            ' routines find the notes of an invoice through FraNum.
            strSQL &= " WHERE Albaranes.Alb_Id = " & rAlb.Alb_Id.ToString
            comando = New MySqlCommand(strSQL, myConn)
            comando.ExecuteNonQuery()

            'Marcar el Alabaran como FACTURADO en numeros positivos
            strSQL = "UPDATE Detalles SET Fra_Id =" & rFra.Fra_Id.ToString
            strSQL &= " WHERE Detalles.Alb_Id =" & rAlb.Alb_Id.ToString
            comando.CommandText = strSQL
            comando.ExecuteNonQuery()
            comando.Dispose()
            'Añadimos las lineas del albaran

            strSQL = "SELECT * FROM Albaranes INNER JOIN Detalles"
            ' The join brings the lines of every note on this invoice, ordered by note number and
            ' then LineaAlb, and numbers them 1, 2, 3 and so on: note 5 with three lines and note
            ' 8 with two give LineaFra 1 to 5, note 5 first. The command builder cannot work from
            ' a join, so the update command is written by hand and changes only LineaFra.
            strSQL &= " ON Albaranes.Alb_Id = Detalles.Alb_Id"
            strSQL &= " WHERE Fra_Id = " & rFra.Fra_Id.ToString
            strSQL &= " AND Albaranes.Numero > 0"
            strSQL &= " ORDER BY Albaranes.Numero,Detalles.LineaAlb"

            daAlb = New MySqlDataAdapter(strSQL, myConn)
            comando = Nothing
            comando = New MySqlCommand()
            comando.Connection = myConn
            comando.CommandText = "UPDATE Detalles SET LineaFra = ? WHERE Det_Id = ?"
            comando.Parameters.Add("LineaFra", MySqlDbType.Int32, 0, "LineaFra")
            comando.Parameters.Add("Det_Id", MySqlDbType.Int32, 0, "Det_Id")
            daAlb.UpdateCommand = comando

            daAlb.FillSchema(dSet, SchemaType.Source, "Detalles")
            daAlb.Fill(dSet, "Detalles")

            ' NumIni is not reset before the next pass, so lines without a note continue after the
            ' last note line.
            NumIni = 1
            If dSet.Tables("Detalles").Rows.Count > 0 Then
                'Las lineas de albaran preceden a la posible cabecera de facturas
                NumIni = 1
                For Each dRow In dSet.Tables("Detalles").Rows
                    dRow.Item("LineaFra") = NumIni
                    NumIni = NumIni + 1
                Next dRow
                daAlb.Update(dSet, "Detalles")
            End If
            Try
                comando.Dispose()
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Detalles")) Then dSet.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try
            'Añadimos los textos fijos que quedan al final   

            strSQL = "SELECT * FROM Detalles WHERE Fra_Id=" & rFra.Fra_Id.ToString
            ' Lines with no note keep their relative order by old LineaFra and are numbered after
            ' the note lines, for example 6 and 7 after five note lines.
            strSQL &= " AND Alb_Id IS Null"
            strSQL &= " ORDER BY Detalles.LineaFra"

            daAlb = New MySqlDataAdapter(strSQL, myConn)
            comando = Nothing
            comando = New MySqlCommand()
            comando.Connection = myConn
            comando.CommandText = "UPDATE Detalles SET LineaFra = ? WHERE Det_Id = ?"
            comando.Parameters.Add("LineaFra", MySqlDbType.Int32, 0, "LineaFra")
            comando.Parameters.Add("Det_Id", MySqlDbType.Int32, 0, "Det_Id")
            daAlb.UpdateCommand = comando

            daAlb.FillSchema(dSet, SchemaType.Source, "Detalles")
            daAlb.Fill(dSet, "Detalles")

            'Las lineas de albaran preceden a la posible cabecera de facturas
            If dSet.Tables("Detalles").Rows.Count > 0 Then
                For Each dRow In dSet.Tables("Detalles").Rows
                    dRow.Item("LineaFra") = NumIni
                    NumIni = NumIni + 1
                Next dRow
                daAlb.Update(dSet, "Detalles")
            End If
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Detalles")) Then dSet.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            'LECTURA DE LOS DETALLES DE LA FACTURA (UNO A UNO)
            'Cargamos los Importes
            totalBase = 0
            totalIva = 0
            cuotaIva = 0
            impor = 0
            total = 0
            importe = 0
            ' LIva's running sums are cleared first; otherwise they would still hold the figures
            ' of the last invoice computed.
            For num = 0 To LIva.Length - 1
                LIva(num).base = 0
                LIva(num).civa = 0
                LIva(num).crec = 0
            Next
            ' Totals come from every line now carrying this Fra_Id, so the lines of all notes on
            ' the invoice and its free lines count, not only the note just added.
            strSQL = "SELECT * FROM Detalles WHERE Fra_Id = " & rFra.Fra_Id.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.Fill(dSet, "Detalles")
            For Each dRow In dSet.Tables("Detalles").Rows
                importe = ValCDbl(dRow.Item("Importe"))

                ' Lines with amount 0, Null amounts included, add nothing; other amounts are
                ' rounded to cents before any tax.
                If Not importe = 0 Then
                    importe = FormatNum(importe, 2, True)
                    tipoIva = dRow.Item("Iva_Id")

                    'Calculo el Iva y la base imponible
                    If tipoIva > 0 Then
                        ' Tax is rounded to cents per line: an amount of 100 with an Iva of 21
                        ' gives a quota of 21.00 and a line total of 121.00. When the invoice's
                        ' RIva_Id is 2, the change in the rounded running surcharge is added as
                        ' well: with a Rec of 5.2 on the first such line, crec goes from 0 to
                        ' 5.20, the quota becomes 26.20 and the line total 126.20.
                        For num = 0 To LIva.Length - 1
                            If tipoIva = LIva(num).Iva_Id Then
                                cuotaIva = importe * LIva(num).Iva / 100
                                cuotaIva = FormatNum(cuotaIva, 2, True)
                                LIva(num).base += importe
                                LIva(num).civa += cuotaIva
                                ' The literal 2 is the value MDIFra_Load gives regRIvaREquiv.
                                If rFra.RIva_Id = 2 Then
                                    ' The line takes its share of the running surcharge: the new
                                    ' total less the old one.
                                    cuotaIva = cuotaIva - LIva(num).crec
                                    LIva(num).crec = LIva(num).crec + (importe * LIva(num).Rec / 100)
                                    LIva(num).crec = FormatNum(LIva(num).crec, 2, True)
                                    cuotaIva = cuotaIva + LIva(num).crec
                                End If

                            End If
                        Next
                    End If
                    'Totales Factura
                    impor = importe + cuotaIva
                    impor = FormatNum(impor, 2, True)
                    totalBase += importe
                    totalIva += cuotaIva
                    total += impor
                End If
            Next dRow
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Detalles")) Then dSet.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            'Cabecera de la Factura
            strSQL = "SELECT * FROM Facturas WHERE Fra_Id = " & rFra.Fra_Id.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            cmd = New MySqlCommandBuilder(daAlb)
            daAlb.UpdateCommand = cmd.GetUpdateCommand()
            daAlb.InsertCommand = cmd.GetInsertCommand()
            daAlb.DeleteCommand = cmd.GetDeleteCommand()
            daAlb.FillSchema(dSet, SchemaType.Source, "Facturas")
            daAlb.Fill(dSet, "Facturas")

            dRow = dSet.Tables("Facturas").Rows(0)
            ' Base is the sum of rounded line amounts, CuotaIVA the sum of line quotas including
            ' any surcharge, Importe the sum of rounded line totals; the IVA column is written as
            ' 0.
            dRow.Item("Base") = totalBase
            dRow.Item("IVA") = 0
            dRow.Item("CuotaIVA") = totalIva
            dRow.Item("Importe") = total


            daAlb.Update(dSet, "Facturas")

            Try
                dRow = Nothing
                cmd.Dispose()

                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try

            'MODIFICAR LAS FECHAS DE LOS RECIBOS

            If modifVtos Then
                ' With modifVtos the receipts are rebuilt from the invoice's payment form, or from
                ' regFPdef when that form is missing.
                strSQL = "SELECT * FROM FP WHERE FP_Id = " & rFra.FP_Id.ToString
                dAd = New MySqlDataAdapter(strSQL, myConn)
                dAd.Fill(dSet, "FP")
                If dSet.Tables("FP").Rows.Count > 0 Then
                    With dSet.Tables("FP").Rows(0)
                        datFP.FP_Id = .Item("FP_Id")
                        datFP.Nombre = .Item("Nombre")
                        datFP.Plazos = .Item("Plazos")
                        datFP.PDias = .Item("PDias")
                        datFP.MDias = .Item("MDias")
                        datFP.DM = .Item("DM")
                    End With
                Else
                    'Usamos los datos por defecto de la FP
                    With regFPdef
                        datFP.FP_Id = .FP_Id
                        datFP.Nombre = .Nombre
                        datFP.Plazos = .Plazos
                        datFP.PDias = .PDias
                        datFP.MDias = .MDias
                        datFP.DM = .DM
                    End With
                End If
                Try
                    dAd.Dispose()
                    If Not IsNothing(dSet.Tables("FP")) Then dSet.Tables.Remove("FP")
                Catch ex As Exception
                End Try


                ' The invoice's existing receipts are loaded with their keys so the loop below can
                ' rewrite them in place.
                strSQL = "SELECT * FROM Recibos WHERE Fra_Id = " & rFra.Fra_Id.ToString
                dAd = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(dAd)
                dAd.UpdateCommand = cmd.GetUpdateCommand()
                dAd.InsertCommand = cmd.GetInsertCommand()
                dAd.DeleteCommand = cmd.GetDeleteCommand()
                dAd.FillSchema(dSet, SchemaType.Source, "Recibos")
                dAd.Fill(dSet, "Recibos")
                'Generamos los recibos automaticamente el vencimiento de recibos
                plazos = datFP.Plazos

                ' First due date is the invoice date plus PDias in DM units, each further one
                ' MDias later, so PDias 30 and MDias 30 give 30, 60 and 90 units after the invoice
                ' date. Every installment is total / Plazos rounded to cents except the last,
                ' which takes the remainder: 100 in 3 gives 33.33, 33.33 and 33.34. Existing
                ' receipts are reused in order and new rows added when there are fewer.
                NumF = dSet.Tables("Recibos").Rows.Count
                NumIni = 0
                'Datos iniciales
                ultFecha = rFra.fecha
                ultFecha = DateAdd(datFP.DM, datFP.PDias, ultFecha)
                impor = total / datFP.Plazos
                impor = FormatNum(impor, 2, True)
                For num = 0 To datFP.Plazos - 1
                    If num = datFP.Plazos - 1 Then impor = total - totalRec
                    totalRec += impor
                    If Not NumIni > NumF - 1 Then
                        dRow = dSet.Tables("Recibos").Rows(NumIni)

                        ' Receipt number is 'FRA ' and the invoice number padded to four digits,
                        ' so invoice 7 gives 'FRA 0007'.
                        dRow.Item("Numero") = ValString("FRA " & Format(rFra.numero, "0000"), 0, Nothing)
                        dRow.Item("Cl_Id") = rFra.Cl_Id
                        dRow.Item("Fra_Id") = rFra.Fra_Id
                        dRow.Item("Importe") = impor
                        dRow.Item("Lugar") = regEmp.Poblacion
                        dRow.Item("Fecha") = rFra.fecha
                        dRow.Item("Vto") = ultFecha
                        dRow.Item("NPlazo") = NumIni + 1
                        dRow.Item("TPlazo") = datFP.Plazos
                        dRow.Item("Sel") = False
                        dRow.Item("Impr") = False
                        dRow.Item("ER_Id") = 1
                        dRow = Nothing
                        NumIni = NumIni + 1
                    Else
                        dRow = dSet.Tables("Recibos").NewRow

                        dRow.Item("Numero") = ValString("FRA " & Format(rFra.numero, "0000"), 0, Nothing)
                        dRow.Item("Cl_Id") = rFra.Cl_Id
                        dRow.Item("Fra_Id") = rFra.Fra_Id
                        dRow.Item("Importe") = impor
                        dRow.Item("Lugar") = regEmp.Poblacion
                        dRow.Item("Fecha") = rFra.fecha
                        dRow.Item("Vto") = ultFecha
                        dRow.Item("NPlazo") = NumIni + 1
                        dRow.Item("TPlazo") = datFP.Plazos
                        dRow.Item("Sel") = False
                        dRow.Item("Impr") = False
                        dRow.Item("ER_Id") = 1
                        dSet.Tables("Recibos").Rows.Add(dRow)
                        dRow = Nothing
                        NumIni = NumIni + 1
                    End If
                    'Generamos una nueva fecha de vto
                    ultFecha = DateAdd(datFP.DM, datFP.MDias, ultFecha)
                Next num
                ' Delete only marks rows, so indexes stay valid during the loop: with four
                ' existing receipts and two installments, rows at index 2 and 3 are marked and
                ' Update removes them.
                If NumIni < NumF Then
                    For num = NumIni + 1 To NumF
                        dSet.Tables("Recibos").Rows(num - 1).Delete()
                    Next
                End If
                dAd.Update(dSet, "Recibos")

                Try
                    dRow = Nothing
                    cmd.Dispose()

                    dAd.Dispose()
                    If Not IsNothing(dSet.Tables("Recibos")) Then dSet.Tables.Remove("Recibos")
                Catch ex As Exception
                End Try
            End If

            ' Reached only after every step; an exception or a message-box exit leaves the default
            ' False.
            FacturarAlbaran = True

        Catch ex As Exception
        End Try

salir:
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            dSet.Tables.Clear()
            dSet.Dispose()
        Catch ex As Exception
        End Try
salir1:
    End Function

    Public Sub QuitFacturarAlbaran(ByRef numAlbaran As Long, ByVal modifVtos As Boolean)

        ' Detaches the delivery note numAlbaran from its invoice: removes its heading line,
        ' renumbers its lines from 1 and clears FraNum on the note and Fra_Id on its lines. If
        ' other notes still name the same invoice number, FacturarAlbaran is called for the first
        ' of them to renumber and total the invoice again; the steps after that recompute the
        ' invoice totals from its remaining lines and, with modifVtos, rebuild its receipts the
        ' same way FacturarAlbaran does. A note that is not invoiced gets a message and numAlbaran
        ' comes back as 0.
        Dim dSet As DataSet
        Dim num As Long
        Dim daAlb As MySqlDataAdapter
        Dim dAd As MySqlDataAdapter
        Dim cmd As MySqlCommandBuilder
        Dim strSQL As String
        Dim comando As MySqlCommand
        Dim lineaAlb As Integer
        Dim lineaFra As Integer
        Dim ultFecha As Date

        'Datos necesarios del Albaran
        Dim rAlb As New datAlb
        Dim rFra As New datFra

        'Variables auxiliares  Importes y bases
        Dim impor As Double
        Dim cuotaIva As Double
        Dim total As Double
        Dim totalBase As Double
        Dim totalIva As Double
        Dim totalRec As Double
        Dim importe As Double
        Dim tipoIva As Integer
        Dim plazos As Integer

        Dim numLineaAlb As Integer
        Dim textoAlb, Avisos As String
        Dim NumF, NumIni As Integer

        Dim daCFra As MySqlDataAdapter
        Dim dACDFra As MySqlDataAdapter
        Dim numCFraID As Long
        Dim cmd2 As MySqlCommand
        Dim numLineaFra As Integer
        Dim dRow As DataRow
        Dim dRec As DataRow
        Dim datFP As New datFP
        Dim dARec As MySqlDataAdapter

        Dim nplazo As Integer
        Dim tplazo As Integer
        Dim BRec As Single
        Dim Crec As Single

        Dim Error2 As Boolean

        Try
            dSet = New DataSet

            'COMPROBACION DEL ALBARAN(NumDef)
            'Obtenemos los datos del Albaran
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            ' Opened here because the direct commands below need it; FacturarAlbaran, called
            ' midway, closes it on its own exit.
            strSQL = "SELECT * FROM Albaranes WHERE Numero = " & numAlbaran.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.Fill(dSet, "Albaranes")
            'Si no no existe da error
            If dSet.Tables("Albaranes").Rows.Count = 0 Then
                MsgBox("El Albaran no existe")
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
                GoTo salir
            End If
            'Leemos el archivo de Albaranes
            With dSet.Tables("Albaranes").Rows(0)
                rAlb.Alb_Id = .Item("Alb_Id")
                rAlb.numero = .Item("Numero")
                rAlb.fecha = .Item("Fecha")
                rAlb.Cl_Id = .Item("Cl_Id")
                rAlb.ObservAlb = ValString(.Item("ObservAlb"), 0, "")
                rAlb.ObservAlbImpr = ValString(.Item("ObservAlbImpr"), 0, "")
                rAlb.ObservFra = ValString(.Item("ObservFra"), 0, "")
                rAlb.FP_Id = .Item("FP_Id")
                rAlb.RIva_Id = .Item("RIva_Id")
                ' ValCDbl lets a Null FraNum through as 0, which the check below treats as not
                ' invoiced.
                rAlb.FraNum = ValCDbl(.Item("FraNum"))
            End With

            'Liberamos los datos del Albaran
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            'COMPROBACION SI EL ALBARAN YA ESTA FACTURADO

            If rAlb.FraNum = 0 Then
                'Albaran no está facturado Da Error
                Avisos = "El Albaran " & numAlbaran
                Avisos &= " no está facturado."
                MsgBox(Avisos)
                ' numAlbaran is ByRef, so setting it to 0 tells the caller nothing was detached.
                numAlbaran = 0
                GoTo salir
            End If

            textoAlb = "Albaran " & rAlb.numero & " de " & rAlb.fecha
            ' The heading is found by the exact text FacturarAlbaran wrote, passed as a parameter
            ' rather than joined into the SQL.
            strSQL = "DELETE FROM Detalles WHERE Alb_Id = " & rAlb.Alb_Id.ToString
            strSQL &= " AND Concepto = @Concepto"
            comando = New MySqlCommand(strSQL, myConn)
            comando.Parameters.AddWithValue("@Concepto", textoAlb)
            comando.ExecuteNonQuery()
            comando.Dispose()

            ' LineaAlb order is kept, so lines stay in the order they had on the note.
            strSQL = "SELECT * FROM Detalles WHERE Alb_Id = " & rAlb.Alb_Id.ToString
            strSQL &= " ORDER BY LineaAlb"
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            cmd = New MySqlCommandBuilder(daAlb)
            daAlb.UpdateCommand = cmd.GetUpdateCommand()
            daAlb.InsertCommand = cmd.GetInsertCommand()
            daAlb.DeleteCommand = cmd.GetDeleteCommand()

            daAlb.FillSchema(dSet, SchemaType.Source, "Detalles")
            daAlb.Fill(dSet, "Detalles")

            ' With the heading gone the lines are renumbered from 1: 2, 3, 4 become 1, 2, 3.
            numLineaAlb = 1
            For Each dRow In dSet.Tables("Detalles").Rows
                dRow.Item("LineaAlb") = numLineaAlb
                numLineaAlb = numLineaAlb + 1
            Next dRow
            daAlb.Update(dSet, "Detalles")

            Try
                cmd.Dispose()

                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Detalles")) Then dSet.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            ' FraNum 0 on the note and a Null Fra_Id on its lines mark it as not invoiced, so a
            ' later FacturarAlbaran treats it as new and adds a heading again.
            strSQL = "UPDATE Albaranes SET FraNum = 0 WHERE Albaranes.Alb_Id = " & rAlb.Alb_Id.ToString
            comando = New MySqlCommand(strSQL, myConn)
            comando.ExecuteNonQuery()

            'Marcar el Alabaran como NO FACTURADO

            strSQL = "UPDATE Detalles SET Fra_Id = Null WHERE Detalles.Alb_Id = " & rAlb.Alb_Id.ToString
            comando = New MySqlCommand(strSQL, myConn)
            comando.ExecuteNonQuery()
            comando.Dispose()

            ' rAlb.FraNum is the invoice number; the remaining note that comes first in the result
            ' is re-invoiced, and since its own FraNum already points there, FacturarAlbaran takes
            ' the existing-invoice path and adds no new heading.
            strSQL = "SELECT Numero FROM Albaranes WHERE FraNum = " & rAlb.FraNum.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.FillSchema(dSet, SchemaType.Source, "Albaranes")
            daAlb.Fill(dSet, "Albaranes")

            If dSet.Tables("Albaranes").Rows.Count > 0 Then
                'Pasamos todas las cabeceras válidas
                NumIni = ValCDbl(dSet.Tables("Albaranes").Rows(0).Item("Numero"))
                ' FechaAlbaran, no campaign text and no remarks are passed, so only line
                ' numbering, totals and, when asked, receipts are redone.
                FacturarAlbaran(NumIni, rAlb.FraNum, FechaFra.FechaAlbaran, Now.Date, False, False, modifVtos, False)
            End If
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            'Cargamos los Importes
            importe = 0
            cuotaIva = 0
            impor = 0
            totalBase = 0
            totalIva = 0
            total = 0

            For num = 0 To LIva.Length - 1
                LIva(num).base = 0
                LIva(num).civa = 0
                LIva(num).crec = 0
            Next


            strSQL = "SELECT Fra_Id FROM Facturas WHERE Numero = " & rAlb.FraNum.ToString
            comando = New MySqlCommand(strSQL, myConn)
            rFra.Fra_Id = ValCDbl(comando.ExecuteScalar())
            comando.Dispose()

            ' The totals and the receipts below need the invoice's VAT regime, number, date,
            ' customer and payment form, not only its Fra_Id.
            dAd = New MySqlDataAdapter("SELECT * FROM Facturas WHERE Fra_Id = @Fra_Id", myConn)
            dAd.SelectCommand.Parameters.AddWithValue("@Fra_Id", rFra.Fra_Id)
            dAd.Fill(dSet, "Fra")
            With dSet.Tables("Fra").Rows(0)
                rFra.numero = .Item("Numero")
                rFra.fecha = .Item("Fecha")
                rFra.Cl_Id = .Item("Cl_Id")
                rFra.FP_Id = .Item("FP_Id")
                rFra.RIva_Id = .Item("RIva_Id")
            End With
            dSet.Tables.Remove("Fra")

            strSQL = "SELECT * FROM Detalles WHERE Fra_Id = " & rFra.Fra_Id.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.Fill(dSet, "Detalles")
            ' Same per-line tax and surcharge rules as in FacturarAlbaran, so the two loops have
            ' to change together.
            For Each dRow In dSet.Tables("Detalles").Rows
                importe = ValCDbl(dRow.Item("Importe"))

                If Not importe = 0 Then
                    importe = FormatNum(importe, 2, True)
                    tipoIva = dRow.Item("Iva_Id")

                    If tipoIva > 0 Then
                        For num = 0 To LIva.Length - 1
                            If tipoIva = LIva(num).Iva_Id Then
                                cuotaIva = importe * LIva(num).Iva / 100
                                cuotaIva = FormatNum(cuotaIva, 2, True)
                                LIva(num).base += importe
                                LIva(num).civa += cuotaIva
                                If rFra.RIva_Id = 2 Then
                                    ' The line takes its share of the running surcharge: the new
                                    ' total less the old one.
                                    cuotaIva = cuotaIva - LIva(num).crec
                                    LIva(num).crec = LIva(num).crec + (importe * LIva(num).Rec / 100)
                                    LIva(num).crec = FormatNum(LIva(num).crec, 2, True)
                                    cuotaIva = cuotaIva + LIva(num).crec
                                End If
                            End If
                        Next
                    End If
                    'Totales Factura
                    impor = importe + cuotaIva
                    impor = FormatNum(impor, 2, True)
                    totalBase += importe
                    totalIva += cuotaIva
                    total += impor
                End If
            Next dRow
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Detalles")) Then dSet.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            'Cabecera de la Factura
            strSQL = "SELECT * FROM Facturas WHERE Fra_Id = " & rFra.Fra_Id.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            cmd = New MySqlCommandBuilder(daAlb)
            daAlb.UpdateCommand = cmd.GetUpdateCommand()
            daAlb.InsertCommand = cmd.GetInsertCommand()
            daAlb.DeleteCommand = cmd.GetDeleteCommand()
            daAlb.FillSchema(dSet, SchemaType.Source, "Facturas")
            daAlb.Fill(dSet, "Facturas")

            dRow = dSet.Tables("Facturas").Rows(0)
            dRow.Item("Base") = totalBase
            dRow.Item("IVA") = 0
            dRow.Item("CuotaIVA") = totalIva
            dRow.Item("Importe") = total


            daAlb.Update(dSet, "Facturas")

            Try
                dRow = Nothing
                cmd.Dispose()

                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try
            ' Same receipt rebuild as in FacturarAlbaran: installments of total / Plazos rounded
            ' to cents with the remainder on the last, existing rows reused in order and surplus
            ' ones deleted.
            If modifVtos Then
                strSQL = "SELECT * FROM FP WHERE FP_Id = " & rFra.FP_Id.ToString
                dARec = New MySqlDataAdapter(strSQL, myConn)
                dARec.Fill(dSet, "FP")
                If dSet.Tables("FP").Rows.Count > 0 Then
                    With dSet.Tables("FP").Rows(0)
                        datFP.FP_Id = .Item("FP_Id")
                        datFP.Nombre = .Item("Nombre")
                        datFP.Plazos = .Item("Plazos")
                        datFP.PDias = .Item("PDias")
                        datFP.MDias = .Item("MDias")
                        datFP.DM = .Item("DM")
                    End With
                Else
                    With regFPdef
                        datFP.FP_Id = .FP_Id
                        datFP.Nombre = .Nombre
                        datFP.Plazos = .Plazos
                        datFP.PDias = .PDias
                        datFP.MDias = .MDias
                        datFP.DM = .DM
                    End With
                End If
                Try
                    dARec.Dispose()
                    If Not IsNothing(dSet.Tables("FP")) Then dSet.Tables.Remove("FP")
                Catch ex As Exception
                End Try

                strSQL = "SELECT * FROM Recibos WHERE Fra_Id = " & rFra.Fra_Id.ToString
                dARec = New MySqlDataAdapter(strSQL, myConn)
                cmd = New MySqlCommandBuilder(dARec)
                dARec.UpdateCommand = cmd.GetUpdateCommand()
                dARec.InsertCommand = cmd.GetInsertCommand()
                dARec.DeleteCommand = cmd.GetDeleteCommand()
                dARec.FillSchema(dSet, SchemaType.Source, "Recibos")
                dARec.Fill(dSet, "Recibos")
                'Generamos los recibos automaticamente el vencimiento de recibos
                plazos = datFP.Plazos

                NumF = dSet.Tables("Recibos").Rows.Count
                NumIni = 0
                'Datos iniciales
                ultFecha = rFra.fecha
                ultFecha = DateAdd(datFP.DM, datFP.PDias, ultFecha)
                impor = total / datFP.Plazos
                impor = FormatNum(impor, 2, True)
                For num = 0 To datFP.Plazos - 1
                    If num = datFP.Plazos - 1 Then impor = total - totalRec
                    totalRec += impor
                    If Not NumIni > NumF - 1 Then
                        dRec = dSet.Tables("Recibos").Rows(NumIni)

                        dRec.Item("Numero") = ValString("FRA " & Format(rFra.numero, "0000"), 0, Nothing)
                        dRec.Item("Cl_Id") = rFra.Cl_Id
                        dRec.Item("Fra_Id") = rFra.Fra_Id
                        dRec.Item("Importe") = impor
                        dRec.Item("Lugar") = regEmp.Poblacion
                        dRec.Item("Fecha") = rFra.fecha
                        dRec.Item("Vto") = ultFecha
                        dRec.Item("NPlazo") = NumIni + 1
                        dRec.Item("TPlazo") = datFP.Plazos
                        dRec.Item("ER_Id") = 1
                        dRec = Nothing
                        NumIni = NumIni + 1
                    Else
                        dRec = dSet.Tables("Recibos").NewRow

                        dRec.Item("Numero") = ValString("FRA " & Format(rFra.numero, "0000"), 0, Nothing)
                        dRec.Item("Cl_Id") = rFra.Cl_Id
                        dRec.Item("Fra_Id") = rFra.Fra_Id
                        dRec.Item("Importe") = impor
                        dRec.Item("Lugar") = regEmp.Poblacion
                        dRec.Item("Fecha") = rFra.fecha
                        dRec.Item("Vto") = ultFecha
                        dRec.Item("NPlazo") = NumIni + 1
                        dRec.Item("TPlazo") = datFP.Plazos
                        dRec.Item("ER_Id") = 1
                        dSet.Tables("Recibos").Rows.Add(dRec)
                        dRec = Nothing
                        NumIni = NumIni + 1
                    End If
                    'Generamos una nueva fecha de vto
                    ultFecha = DateAdd(datFP.DM, datFP.MDias, ultFecha)
                Next num
                If NumIni < NumF Then
                    For num = NumIni + 1 To NumF
                        dSet.Tables("Recibos").Rows(num - 1).Delete()
                    Next
                End If
                dARec.Update(dSet, "Recibos")

                Try
                    dRec = Nothing
                    cmd.Dispose()
                    dARec.Dispose()
                    If Not IsNothing(dSet.Tables("Recibos")) Then dSet.Tables.Remove("Recibos")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
salir:
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            dSet.Tables.Clear()
            dSet.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Eliminar Albaran.
    ''' </summary>
    ''' <param name="numAlbaran">Numero del Albaran</param>
    ''' <remarks></remarks>
    Public Sub EliminarAlbaran(ByVal numAlbaran As Long, ByVal numIdAlb As Long)

        ' Deletes a delivery note found by number, or by Alb_Id when numAlbaran is not positive,
        ' together with all its lines; a note on an invoice is first detached with
        ' QuitFacturarAlbaran with receipts rebuilt. A missing note ends the call without a
        ' message.
        Dim dSet As DataSet
        Dim dRow As DataRow
        Dim rAlb As datAlb
        Dim cmd As MySqlCommand
        Dim num As Long
        Dim daAlb As MySqlDataAdapter
        Dim ultFraNum As Long
        Dim comando As MySqlCommand
        Dim strSQL As String

        'Comprobamos si el albaran está facturado
        'Si FraNum > 0 Quitamos de la factura las lineas
        Try
            dSet = New System.Data.DataSet()
            If myConn.State = ConnectionState.Closed Then myConn.Open()

            'Obtenemos los datos del Albaran
            If numAlbaran > 0 Then
                strSQL = "SELECT Alb_Id, Numero, FraNum FROM Albaranes WHERE Numero = " & numAlbaran.ToString
            Else
                strSQL = "SELECT Alb_Id, Numero, FraNum FROM Albaranes WHERE Alb_Id = " & numIdAlb.ToString

            End If

            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.Fill(dSet, "Albaranes")
            'Si no no existe da error
            If dSet.Tables("Albaranes").Rows.Count = 0 Then
                'Albaran no existe
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
                GoTo salir
            End If
            rAlb.Alb_Id = ValCDbl(dSet.Tables("Albaranes").Rows(0).Item("Alb_Id"))
            ' The stored number replaces the argument so the lookup-by-id path still hands a real
            ' note number to QuitFacturarAlbaran.
            numAlbaran = ValCDbl(dSet.Tables("Albaranes").Rows(0).Item("Numero"))
            ultFraNum = ValCDbl(dSet.Tables("Albaranes").Rows(0).Item("FraNum"))

            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            'Liberamos los datos del Albaran
            If ultFraNum > 0 Then
                QuitFacturarAlbaran(numAlbaran, True)
            End If
            ' QuitFacturarAlbaran closes myConn on exit, so it is reopened before the deletes.
            If myConn.State = ConnectionState.Closed Then myConn.Open()

            strSQL = "DELETE FROM Detalles WHERE Alb_Id = " & rAlb.Alb_Id.ToString
            cmd = New MySqlCommand(strSQL, myConn)
            cmd.ExecuteNonQuery()

            strSQL = "DELETE FROM Albaranes WHERE Alb_Id = " & rAlb.Alb_Id.ToString
            cmd = New MySqlCommand(strSQL, myConn)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

        Catch ex As Exception
        End Try
salir:
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            dSet.Tables.Clear()
            dSet.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Eliminar Factura.
    ''' </summary>
    ''' <param name="numFactura">Numero de la Factura</param>
    ''' <remarks></remarks>
    Public Sub EliminarFactura(ByVal numFactura As Long, ByVal numIdFra As Long, ByVal delVtos As Boolean)

        ' Deletes an invoice found by number, or by Fra_Id when numFactura is not positive. Each
        ' note on it is first detached through QuitFacturarAlbaran without rebuilding receipts,
        ' which keeps the notes and their lines but unlinks them; then the invoice's lines with no
        ' note, its receipts when delVtos is True, and its header are deleted. A missing invoice
        ' ends the call without a message.
        Dim dSet As DataSet
        Dim dRow As DataRow
        Dim rFra As datFra
        Dim cmd As MySqlCommand
        Dim num As Long
        Dim daAlb As MySqlDataAdapter
        Dim comando As MySqlCommand
        Dim strSQL As String
        Dim Alb As New datAlb

        'Comprobamos si la la factura existe
        'Si existe, liberamos los albaranes que estuvieran en ella
        'despues eliminamos los detalles que tuviera la factura
        'Por ultimo, eliminamos la cabecera de la factura
        Try
            dSet = New System.Data.DataSet()
            If myConn.State = ConnectionState.Closed Then myConn.Open()

            'Obtenemos los datos de la Factura
            If numFactura > 0 Then
                strSQL = "SELECT Fra_Id, Numero FROM Facturas WHERE Numero = " & numFactura.ToString
            Else
                strSQL = "SELECT Fra_Id, Numero FROM Facturas WHERE Fra_Id = " & numIdFra.ToString
            End If
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.Fill(dSet, "Facturas")
            'Si no no existe da error
            If dSet.Tables("Facturas").Rows.Count = 0 Then
                'Factura no existe
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
                GoTo salir1
            End If
            ' Ids pass through ValCDbl, so a Null comes out as 0 instead of an error.
            rFra.Fra_Id = ValCDbl(dSet.Tables("Facturas").Rows(0).Item("Fra_Id"))
            rFra.numero = ValCDbl(dSet.Tables("Facturas").Rows(0).Item("Numero"))

            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try

            'Liberamos los Albaranes antes de eliminar la factura
            strSQL = "SELECT Numero FROM Albaranes WHERE FraNum = " & rFra.numero.ToString
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.FillSchema(dSet, SchemaType.Source, "Albaranes")
            daAlb.Fill(dSet, "Albaranes")
            ' The note list is read once before the loop; each QuitFacturarAlbaran call
            ' re-invoices the first note still attached, which renumbers and totals the whole
            ' invoice, so the invoice is rebuilt once per note until the last one leaves.
            For Each dRow In dSet.Tables("Albaranes").Rows
                'Liberamos los datos del Albaran
                Alb.numero = dRow.Item("Numero")
                QuitFacturarAlbaran(Alb.numero, False)
            Next

            ' Reopened because QuitFacturarAlbaran closes the connection on exit.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            'Ahora eliminamos la factura

            strSQL = "DELETE FROM Detalles WHERE Alb_Id IS Null AND Fra_Id = " & rFra.Fra_Id.ToString
            ' The detach calls already set Fra_Id to Null on note lines, so only the invoice's
            ' lines with no note remain to delete.
            cmd = New MySqlCommand(strSQL, myConn)
            cmd.ExecuteNonQuery()
            'Si hay recibos emitidos borramos los recibos
            If delVtos Then
                strSQL = "DELETE FROM Recibos WHERE Fra_Id = " & rFra.Fra_Id.ToString
                cmd.CommandText = strSQL
                cmd.ExecuteNonQuery()
            End If
            'Eliminamos la factura
            strSQL = "DELETE FROM Facturas WHERE Fra_Id = " & rFra.Fra_Id.ToString
            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
        End Try
salir1:
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            dSet.Tables.Clear()
            dSet.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Eliminar Factura Y Albaranes incluidos en la factura.
    ''' Primero libera los albaranes
    ''' Despues Elimina los detalles de albaran y facturación
    ''' Por ultimo elimina la factura
    ''' </summary>
    ''' <param name="numFactura">Numero de la Factura</param>
    ''' <remarks></remarks>
    Public Sub EliminarFacturaAlbaranes(ByVal numFactura As Long, ByVal numIdFra As Long, ByVal delVtos As Boolean)

        ' Deletes an invoice together with the delivery notes on it: unlike EliminarFactura the
        ' notes are not detached but removed with all their lines, and then the invoice's free
        ' lines, its receipts when delVtos is True, and the header are deleted.
        Dim dSet As DataSet
        Dim rFra As datFra
        Dim cmd1 As MySqlCommandBuilder
        Dim cmd2 As MySqlCommand
        Dim num As Long
        Dim daAlb, dAd As MySqlDataAdapter
        Dim ultFraNum As Long
        Dim comando As MySqlCommand
        Dim strSQL As String
        Dim Alb As New datAlb
        Dim auxIDAlb As Long
        Dim dRow As DataRow

        'Comprobamos si la la factura existe
        'Si existe, liberamos los albaranes que estuvieran en ella
        'despues eliminamos los detalles que tuviera la factura
        'Por ultimo, eliminamos la cabecera de la factura
        Try
            dSet = New System.Data.DataSet()
            If myConn.State = ConnectionState.Closed Then myConn.Open()

            'Obtenemos los datos de la Factura
            If numFactura > 0 Then
                strSQL = "SELECT Fra_Id, Numero FROM Facturas WHERE Numero = " & numFactura.ToString
            Else
                strSQL = "SELECT Fra_Id, Numero FROM Facturas WHERE Fra_Id = " & numIdFra.ToString
            End If
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            daAlb.Fill(dSet, "Facturas")
            'Si no no existe da error
            If dSet.Tables("Facturas").Rows.Count = 0 Then
                'Factura no existe
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
                GoTo salir1
            End If
            rFra.Fra_Id = ValCDbl(dSet.Tables("Facturas").Rows(0).Item("Fra_Id"))
            numFactura = ValCDbl(dSet.Tables("Facturas").Rows(0).Item("Numero"))

            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Facturas")) Then dSet.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try

            'Liberamos los Albaranes antes de eliminar la factura
            strSQL = "SELECT * FROM Albaranes WHERE FraNum = " & numFactura.ToString
            ' SELECT * gives the command builder the key column it needs to build the delete
            ' command for each note row.
            daAlb = New MySqlDataAdapter(strSQL, myConn)
            cmd1 = New MySqlCommandBuilder(daAlb)
            daAlb.UpdateCommand = cmd1.GetUpdateCommand()
            daAlb.InsertCommand = cmd1.GetInsertCommand()
            daAlb.DeleteCommand = cmd1.GetDeleteCommand()
            daAlb.FillSchema(dSet, SchemaType.Source, "Albaranes")
            daAlb.Fill(dSet, "Albaranes")
            cmd2 = New MySqlCommand()
            cmd2.Connection = myConn
            For Each dRow In dSet.Tables("Albaranes").Rows
                'Eliminamos los detalles del Albaran
                auxIDAlb = dRow.Item("Alb_Id")
                strSQL = "DELETE FROM Detalles WHERE Alb_Id = " & auxIDAlb.ToString
                cmd2.CommandText = strSQL
                cmd2.ExecuteNonQuery()
                ' Delete only marks the row, so the For Each can go on; the Update after the loop
                ' sends the DELETE statements for the notes.
                dRow.Delete()
            Next
            daAlb.Update(dSet, "Albaranes")
            Try
                daAlb.Dispose()
                If Not IsNothing(dSet.Tables("Albaranes")) Then dSet.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            'Ahora eliminamos los textos de la factura

            strSQL = "DELETE FROM Detalles WHERE Alb_Id IS Null AND Fra_Id = " & rFra.Fra_Id.ToString
            ' Lines with a Null Alb_Id are those not belonging to any note, such as campaign
            ' lines.
            cmd2.CommandText = strSQL
            cmd2.ExecuteNonQuery()
            'Si hay recibos emitidos borramos los recibos
            If delVtos Then
                strSQL = "DELETE FROM Recibos WHERE Fra_Id = " & rFra.Fra_Id.ToString
                cmd2.CommandText = strSQL
                cmd2.ExecuteNonQuery()
            End If
            'Eliminamos la factura
            strSQL = "DELETE FROM Facturas WHERE Fra_Id = " & rFra.Fra_Id.ToString
            cmd2.CommandText = strSQL
            cmd2.ExecuteNonQuery()
            cmd2.Dispose()
        Catch ex As Exception
        End Try
salir1:
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Try
            dSet.Tables.Clear()
            dSet.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Public Function certificados() As X509Certificate
        ' Lets the user pick one certificate from the current user's personal store and returns
        ' it, also storing it in CertificadoSys.CertificadoSys. With buscarCertFNMT the store is
        ' filtered by the issuer-name text in the code and only certificates whose chain validates
        ' are offered; otherwise any certificate valid at this moment is offered. Cancelling
        ' returns Nothing, and so does a CryptographicException, such as when the store does not
        ' exist, since it is opened with OpenExistingOnly; other exceptions reach the caller.
        Dim store As X509Store
        Dim fcerts As X509Certificate2Collection
        Dim scert As X509Certificate2Collection
        Dim certSeleccionado As X509Certificate2Collection

        Try
            'Abre el almacen 'My' del usuario actual.
            store = New X509Store("MY", StoreLocation.CurrentUser)
            store.Open(OpenFlags.OpenExistingOnly)

            fcerts = store.Certificates
            If CertificadoSys.buscarCertFNMT Then
                scert = fcerts.Find(X509FindType.FindByIssuerName, "FNMT", True)
            Else
                scert = fcerts.Find(X509FindType.FindByTimeValid, Date.Now, False)
            End If
            ' SelectFromCollection shows the platform's selection dialog; with SingleSelection at
            ' most one certificate comes back, and cancelling gives an empty collection.
            certSeleccionado = X509Certificate2UI.SelectFromCollection(scert, _
                        "Selección del certificado", _
                        "Seleccione el certificado", _
                        X509SelectionFlag.SingleSelection)
            store.Close()

            If certSeleccionado.Count > 0 Then
                CertificadoSys.CertificadoSys = certSeleccionado(0)
                certificados = certSeleccionado(0)
            Else
                certificados = Nothing
            End If

        Catch ex As CryptographicException
            certificados = Nothing
        End Try
    End Function
End Module

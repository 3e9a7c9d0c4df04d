' Builds SEPA direct-debit collection files as pain.008.001.02 XML and adds these methods to the
' remittance form. GenerarSEPA1 is the main path: it writes the group header, then walks the rows
' of dtRec. It calls InfPagoVtos to open a PmtInf block whenever the due date changes, InfRecibos
' to write one DrctDbtTxInf per row, and InfPagoVtosCerrar to close the previous block. Those
' helpers share the form-level writer, strtemp, counters and mregRem/mregCli/mregRec records, so
' they only work between GenerarSEPA1's header and closing code. GenerarSEPA writes a fixed
' single-block, single-receipt file from regEmp/regCli/regRec and opens it afterwards.
Imports System.Text
Imports System.Xml
Partial Public Class frmFraRemesas
    Inherits System.Windows.Forms.Form

#Region "DECLARACIONES"

#End Region

#Region "FUNCIONES PRIVADAS"

    ''' <summary>
    ''' Reduces a free-text value to the character set allowed in the SEPA name and remittance
    ''' fields. For example "José Peña" becomes "José Pena" after the replacements and then "Jos0
    ''' Pena", because É is not in any accepted list. An empty input returns "".
    ''' </summary>
    Private Function CaracteresSEPA(cadena As String) As String
        ' The four replacements run first so that these letters keep a readable form instead of
        ' falling into Case Else.
        cadena = Replace(cadena, "Ñ", "N")
        cadena = Replace(cadena, "ñ", "n")
        cadena = Replace(cadena, "Ç", "C")
        cadena = Replace(cadena, "ç", "c")
        Dim strSalida As String = ""
        ' Mid and Len are 1-based, so i runs from 1 through the full length; a zero-length string
        ' skips the loop.
        For i = 1 To Len(cadena)
            Dim caracter As String = UCase(Mid(cadena, i, 1))
            ' The test uses the upper-cased character, but the original character is appended, so
            ' lower-case letters keep their case.
            Select Case caracter
                Case "A", "B", "C", "D", "E", "F", "G", _
                "H", "I", "J", "K", "L", "M", "N", _
                "O", "P", "Q", "R", "S", "T", "U", _
                "V", "W", "X", "Y", "Z"
                    strSalida = strSalida & Mid(cadena, i, 1)
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "/", "-", "?", ":", "(", ")", ".", ",", "â€˜", "+"
                    strSalida = strSalida & Mid(cadena, i, 1)
                Case " "
                    strSalida = strSalida & Mid(cadena, i, 1)
                ' A disallowed character is replaced with "0" rather than dropped, so the output
                ' length always equals the length after the Ñ/Ç replacements.
                Case Else
                    strSalida = strSalida & "0"
            End Select
        Next
        Return strSalida
    End Function

    ''' <summary>
    ''' Writes one complete file named REME-PRUEBAS.xml with exactly one PmtInf and one
    ''' DrctDbtTxInf. Its counters, creditor identifier and strtemp are locals that shadow the
    ''' form-level ones, so the helper methods and GenerarSEPA1's counters are not affected.
    ''' </summary>
    Private Sub GenerarSEPA()
        mregRem.fecha = Now
        ' With both counters fixed at 1, the ids below always come out as Nemo-VT001 and
        ' Nemo-REC001.
        Dim contRecibos As Integer = 1
        Dim contVtos As Integer = 1
        ' The creditor identifier is derived from the bank account's receipt suffix and the
        ' company NIF, and is reused for InitgPty and CdtrSchmeId.
        Dim IdentificadorAcreedor As String = IdentificadorAcreedorPresentadorSpain(mregCtaBanco.SufijoRecibos, regEmp.NIF)
        Dim strtemp As String = "REME-PRUEBAS"
        ArchivoXml = My.Computer.FileSystem.CombinePath(strDirectorio, strtemp & ".xml")
        ' The writer is created here and closed only at the end, so an exception in between leaves
        ' the file open; this method has no Try block.
        Dim REme As New XmlTextWriter(ArchivoXml, System.Text.Encoding.UTF8)
        REme.WriteStartDocument()
        REme.Formatting = Formatting.Indented
        REme.Indentation = 3
        REme.WriteStartElement("Document")
        ' Declares the xsi prefix and the default pain.008 namespace on the root, so every later
        ' element is in the ISO 20022 namespace.
        REme.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
        REme.WriteAttributeString("xmlns", Nothing, "urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")
        REme.WriteStartElement("CstmrDrctDbtInitn")
        REme.WriteStartElement("GrpHdr")

        strtemp = mregRem.IdentificadorRemesa
        REme.WriteStartElement("MsgId")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        strtemp = CreateDateTime(mregRem.fecha)
        REme.WriteStartElement("CreDtTm")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        strtemp = mregRem.NumRec.ToString
        REme.WriteStartElement("NbOfTxs")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        ' "###0.00" gives two decimals and no group separator, so replacing "," only turns a
        ' culture decimal comma into a dot. For example 1234.5 → "1234,50" → "1234.50".
        strtemp = Format(mregRem.Importe, "###0.00")
        strtemp = strtemp.Replace(",", ".")
        REme.WriteStartElement("CtrlSum")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteStartElement("InitgPty")

        strtemp = CaracteresSEPA(regEmp.Cuenta)
        REme.WriteStartElement("Nm")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        ' A company (EmpAsJuridica) is identified under OrgId and anything else under PrvtId. Both
        ' branches open and close four elements, so nesting is the same either way.
        If regEmp.EmpAsJuridica Then
            REme.WriteStartElement("Id")
            REme.WriteStartElement("OrgId")
            REme.WriteStartElement("Othr")
            strtemp = IdentificadorAcreedor
            REme.WriteStartElement("Id")
            REme.WriteString(strtemp)
            REme.WriteEndElement()
            REme.WriteEndElement()
            REme.WriteEndElement()
            REme.WriteEndElement()
        Else
            REme.WriteStartElement("Id")
            REme.WriteStartElement("PrvtId")
            REme.WriteStartElement("Othr")
            strtemp = IdentificadorAcreedor
            REme.WriteStartElement("Id")
            REme.WriteString(strtemp)
            REme.WriteEndElement()
            REme.WriteEndElement()
            REme.WriteEndElement()
            REme.WriteEndElement()
        End If
        ' Closes InitgPty; the next EndElement closes GrpHdr, leaving CstmrDrctDbtInitn open for
        ' the PmtInf.
        REme.WriteEndElement()

        REme.WriteEndElement()
        REme.WriteStartElement("PmtInf")

        ' Zero-pads the counter to three digits (1 → "001"); PadLeft does not truncate, so values
        ' above 999 just get longer.
        strtemp = mregRem.Nemo & "-VT" & contVtos.ToString.PadLeft(3, "0")

        REme.WriteStartElement("PmtInfId")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteStartElement("PmtMtd")
        REme.WriteString("DD")
        REme.WriteEndElement()

        ' BtchBookg is written as the literal "true" whatever ExtracUnico holds.
        strtemp = mregRem.ExtracUnico
        REme.WriteStartElement("BtchBookg")
        REme.WriteString("true")
        REme.WriteEndElement()

        REme.WriteStartElement("PmtTpInf")

        REme.WriteStartElement("SvcLvl")

            strtemp = mregRem.Servicio
            REme.WriteStartElement("Cd")
            REme.WriteString(strtemp)
            REme.WriteEndElement()
        REme.WriteEndElement()

            REme.WriteStartElement("LclInstrm")
            strtemp = mregRem.ServicioLocal
            REme.WriteStartElement("Cd")
            REme.WriteString(strtemp)
            REme.WriteEndElement()
        REme.WriteEndElement()

            strtemp = "RCUR"
            REme.WriteStartElement("SeqTp")
            REme.WriteString(strtemp)
            REme.WriteEndElement()

            REme.WriteStartElement("CtgyPurp")

            strtemp = "TRAD"
            REme.WriteStartElement("Cd")
            REme.WriteString(strtemp)
            REme.WriteEndElement()

        REme.WriteEndElement()

        REme.WriteEndElement()

        ' The requested collection date comes from the single receipt regRec, formatted as an ISO
        ' date.
        strtemp = Format(regRec.Vto, "yyyy-MM-dd")
        REme.WriteStartElement("ReqdColltnDt")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteStartElement("Cdtr")
            strtemp = regEmp.Cuenta
            REme.WriteStartElement("Nm")
            REme.WriteString(strtemp)
            REme.WriteEndElement()
        REme.WriteEndElement()

        REme.WriteStartElement("CdtrAcct")
        REme.WriteStartElement("Id")

        strtemp = regEmp.IBAN
        REme.WriteStartElement("IBAN")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteEndElement()

        REme.WriteEndElement()

        REme.WriteStartElement("CdtrAgt")
        REme.WriteStartElement("FinInstnId")

        strtemp = regEmp.BIC
        REme.WriteStartElement("BIC")
        REme.WriteString(strtemp)
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()


        strtemp = "SLEV"
        REme.WriteStartElement("ChrgBr")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        ' The scheme identifier always uses the PrvtId/Othr path with SchmeNm Prtry "SEPA",
        ' whether or not the company is a legal entity.
        REme.WriteStartElement("CdtrSchmeId")
        REme.WriteStartElement("Id")
        REme.WriteStartElement("PrvtId")
        REme.WriteStartElement("Othr")
        strtemp = IdentificadorAcreedor
        REme.WriteStartElement("Id")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteStartElement("SchmeNm")
        strtemp = "SEPA"
        REme.WriteStartElement("Prtry")
        REme.WriteString(strtemp)
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()
        ' This sixth EndElement closes CdtrSchmeId; PmtInf stays open so the transaction below is
        ' nested inside it.
        REme.WriteEndElement()
        REme.WriteStartElement("DrctDbtTxInf")
        REme.WriteStartElement("PmtId")

        ' InstrId and EndToEndId both receive this same Nemo-RECnnn value.
        strtemp = mregRem.Nemo & "-REC" & contRecibos.ToString.PadLeft(3, "0")
        REme.WriteStartElement("InstrId")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteStartElement("EndToEndId")
        REme.WriteString(strtemp)
        REme.WriteEndElement()
        REme.WriteEndElement()
        strtemp = Format(regRec.Importe, "###0.00")
        strtemp = strtemp.Replace(",", ".")
        REme.WriteStartElement("InstdAmt")

        ' The Ccy attribute must be written before WriteString; once text content is written, the
        ' writer can no longer add attributes to InstdAmt.
        REme.WriteAttributeString("Ccy", "EUR")

        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteStartElement("DrctDbtTx")
        REme.WriteStartElement("MndtRltdInf")

        ' The mandate reference is built from the client field plus a fixed date literal, and
        ' DtOfSgntr below uses the matching fixed date.
        strtemp = regCli.Cuenta & "-" & "20150131"
        REme.WriteStartElement("MndtId")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        strtemp = "2015-01-31"
        REme.WriteStartElement("DtOfSgntr")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        strtemp = "false"
        REme.WriteStartElement("AmdmntInd")
        REme.WriteString(strtemp)

        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteStartElement("DbtrAgt")
        REme.WriteStartElement("FinInstnId")

        strtemp = regCli.BIC
        REme.WriteStartElement("BIC")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteStartElement("Dbtr")

        strtemp = regCli.Cuenta
        REme.WriteStartElement("Nm")
        REme.WriteString(strtemp)
        REme.WriteEndElement()

        REme.WriteEndElement()

        REme.WriteStartElement("DbtrAcct")
        REme.WriteStartElement("Id")

        strtemp = regCli.IBAN
        REme.WriteStartElement("IBAN")
        REme.WriteString(strtemp)
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()

        REme.WriteStartElement("RmtInf")
        strtemp = regRec.numero
        REme.WriteStartElement("Ustrd")
        REme.WriteString(strtemp)
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()
        REme.WriteEndElement()

        ' WriteEndDocument closes whatever elements are still open, which here is PmtInf,
        ' CstmrDrctDbtInitn and Document after the explicit EndElements.
        REme.WriteEndDocument()
        REme.Flush()
        REme.Close()
        Application.DoEvents()

        ' Starts the file through the shell, so the program associated with .xml opens it.
        Process.Start(ArchivoXml)

    End Sub

    ''' <summary>
    ''' Streams the whole remittance from dtRec into Nemo.xml through the form-level writer. On
    ''' success it fills strMensaje with the output path; on any exception it closes the writer,
    ''' empties strMensaje and shows the exception message.
    ''' </summary>
    Private Sub GenerarSEPA1()
        ' Both counters are form-level and are read by InfPagoVtos and InfRecibos, so they must be
        ' reset before each run.
        contRecibos = 1
        contVtos = 1

        mregRem.ExtracUnico = True
        mregRem.Servicio = "SEPA"
        ' The local instrument code is taken from the combo's selected item and later written into
        ' every PmtInf's LclInstrm/Cd.
        mregRem.ServicioLocal = cmbRemServicio.SelectedItem
        IdentificadorAcreedor = IdentificadorAcreedorPresentadorSpain(mregCtaBanco.SufijoRecibos, regEmp.NIF)
        Try
            ' The file name comes from the remittance's Nemo, so a second run with the same Nemo
            ' writes over the earlier file.
            ArchivoXml = My.Computer.FileSystem.CombinePath(strDirectorio, mregRem.Nemo & ".xml")
            'Preparación del archivo
            writer = New XmlTextWriter(ArchivoXml, System.Text.Encoding.UTF8)
            writer.WriteStartDocument()
            writer.Formatting = Formatting.Indented
            writer.Indentation = 3
            writer.WriteStartElement("Document")
            writer.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
            writer.WriteAttributeString("xmlns", Nothing, "urn:iso:std:iso:20022:tech:xsd:pain.008.001.02")
            writer.WriteStartElement("CstmrDrctDbtInitn")
            writer.WriteStartElement("GrpHdr")


            strtemp = mregRem.IdentificadorRemesa
            writer.WriteStartElement("MsgId")
            writer.WriteString(strtemp)
            writer.WriteEndElement()

            strtemp = CreateDateTime(mregRem.fecha)
            writer.WriteStartElement("CreDtTm")
            writer.WriteString(strtemp)
            writer.WriteEndElement()

            strtemp = mregRem.NumRec.ToString
            writer.WriteStartElement("NbOfTxs")
            writer.WriteString(strtemp)
            writer.WriteEndElement()

            strtemp = Format(mregRem.Importe, "###0.00")
            strtemp = strtemp.Replace(",", ".")
            writer.WriteStartElement("CtrlSum")
            writer.WriteString(strtemp)
            writer.WriteEndElement()

            writer.WriteStartElement("InitgPty")

            strtemp = CaracteresSEPA(regEmp.Cuenta)
            writer.WriteStartElement("Nm")
            writer.WriteString(strtemp)
            writer.WriteEndElement()

            If regEmp.EmpAsJuridica Then
                writer.WriteStartElement("Id")
                writer.WriteStartElement("OrgId")
                writer.WriteStartElement("Othr")
                strtemp = IdentificadorAcreedor
                writer.WriteStartElement("Id")
                writer.WriteString(strtemp)
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
            Else
                writer.WriteStartElement("Id")
                writer.WriteStartElement("PrvtId")
                writer.WriteStartElement("Othr")
                strtemp = IdentificadorAcreedor
                writer.WriteStartElement("Id")
                writer.WriteString(strtemp)
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            writer.WriteEndElement()

            ' Closes GrpHdr; from here until the loop ends, only CstmrDrctDbtInitn and at most one
            ' PmtInf are open.
            writer.WriteEndElement()

            'Cuerpo del Archivo

            antVto = "01/01/1900"
            ' Each row is copied into mregRec/mregCli first, because InfPagoVtos and InfRecibos
            ' read only those records, never the DataRow.
            For Each r As DataRow In dtRec.Rows
                mregRec.Importe = r("Importe")
                mregRec.Vto = r("Vto")
                mregRec.numero = r("Numero")
                mregCli.Cl_Id = r("Cl_Id")
                mregCli.Cuenta = r("CliNombre")
                mregCli.NIF = r("NIF")
                mregCli.Banco = r("Banco")
                mregCli.BIC = r("BIC")
                mregCli.IBAN = r("IBAN")
                mregCli.MandatoRef = r("MandatoRef")
                mregCli.MandatoFecha = r("MandatoFecha")
                mregCli.CliAsJuridica = r("CliAsJuridica")


                ' A new PmtInf starts only when the due date differs from the previous row's.
                ' Grouping therefore depends on row order: a date that comes back after another
                ' date opens a second block. The starting value of antVto makes the first row open
                ' a block unless its Vto equals that value.
                If antVto <> r("Vto") Then
                    ' contRecibos is still 1 on the first row, when no PmtInf is open yet; every
                    ' later date change closes the block opened before.
                    If contRecibos > 1 Then
                        'Esto Cierra los contVtos
                        InfPagoVtosCerrar()
                    End If
                    'Este Inf de pago Abre los contVtos
                    InfPagoVtos()
                    ' Incremented after InfPagoVtos has used it, so blocks are numbered VT001,
                    ' VT002, … in order of appearance.
                    contVtos += 1
                End If
                antVto = r("Vto")
                InfRecibos()

                ' Incremented after InfRecibos, so receipts are REC001, REC002, … across the whole
                ' file, not restarting per due date.
                contRecibos += 1
            Next
            'cierre Archivo

            writer.WriteEndElement()
            ' These two EndElements close the last open PmtInf and CstmrDrctDbtInitn. With no
            ' rows, no PmtInf was opened, so they close CstmrDrctDbtInitn and Document instead.
            writer.WriteEndElement()

            writer.WriteEndDocument()
            writer.Flush()
            Application.DoEvents()
            writer.Close()
            ' The message is built only after Close succeeds, so it never describes a partly
            ' written file.
            strMensaje = "El Archivo " & mregRem.Nemo & ".xml se ha creado en :" & vbCrLf & vbCrLf
            strMensaje = strMensaje & ArchivoXml
        Catch ex As Exception
            ' writer is a form field, so it is closed here to release the file handle before the
            ' error is shown.
            If writer IsNot Nothing Then writer.Close()
            strMensaje = ""
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a PmtInf for the current due date and writes every header child down to CdtrSchmeId,
    ''' deliberately leaving PmtInf open so that InfRecibos can nest transactions inside it. It must
    ''' be balanced by InfPagoVtosCerrar or GenerarSEPA1's final EndElements.
    ''' </summary>
    Private Sub InfPagoVtos()

        writer.WriteStartElement("PmtInf")

        strtemp = mregRem.Nemo & "-VT" & contVtos.ToString.PadLeft(3, "0")

        writer.WriteStartElement("PmtInfId")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteStartElement("PmtMtd")
        writer.WriteString("DD")
        writer.WriteEndElement()

        strtemp = mregRem.ExtracUnico
        writer.WriteStartElement("BtchBookg")
        writer.WriteString("true")
        writer.WriteEndElement()

        writer.WriteStartElement("PmtTpInf")

        writer.WriteStartElement("SvcLvl")

        strtemp = mregRem.Servicio
        writer.WriteStartElement("Cd")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("LclInstrm")
        strtemp = mregRem.ServicioLocal
        writer.WriteStartElement("Cd")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()

        strtemp = "RCUR"
        writer.WriteStartElement("SeqTp")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteStartElement("CtgyPurp")

        strtemp = "TRAD"
        writer.WriteStartElement("Cd")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteEndElement()

        writer.WriteEndElement()

        ' Uses the date of the row that triggered the new block; every later row in the block
        ' shares that Vto under the grouping rule in GenerarSEPA1.
        strtemp = Format(mregRec.Vto, "yyyy-MM-dd")
        writer.WriteStartElement("ReqdColltnDt")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteStartElement("Cdtr")
        ' Unlike GenerarSEPA, the creditor name is passed through CaracteresSEPA, and the account
        ' comes from mregCtaBanco rather than regEmp.
        strtemp = CaracteresSEPA(regEmp.Cuenta)
        writer.WriteStartElement("Nm")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("CdtrAcct")
        writer.WriteStartElement("Id")

        strtemp = mregCtaBanco.IBAN
        writer.WriteStartElement("IBAN")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteEndElement()

        writer.WriteEndElement()

        writer.WriteStartElement("CdtrAgt")
        writer.WriteStartElement("FinInstnId")

        strtemp = mregCtaBanco.BIC
        writer.WriteStartElement("BIC")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndElement()

        strtemp = "SLEV"
        writer.WriteStartElement("ChrgBr")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteStartElement("CdtrSchmeId")
        writer.WriteStartElement("Id")
        writer.WriteStartElement("PrvtId")
        writer.WriteStartElement("Othr")
        strtemp = IdentificadorAcreedor
        writer.WriteStartElement("Id")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteStartElement("SchmeNm")
        strtemp = "SEPA"
        writer.WriteStartElement("Prtry")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndElement()
        ' This sixth EndElement closes CdtrSchmeId; PmtInf is still open on return.
        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Closes exactly one element, which must be the PmtInf left open by InfPagoVtos, because
    ''' InfRecibos always returns with its own elements balanced.
    ''' </summary>
    Private Sub InfPagoVtosCerrar()
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes one complete, self-closed DrctDbtTxInf for the current mregRec/mregCli inside the
    ''' open PmtInf, numbered from contRecibos.
    ''' </summary>
    Private Sub InfRecibos()

        writer.WriteStartElement("DrctDbtTxInf")
        writer.WriteStartElement("PmtId")

        strtemp = mregRem.Nemo & "-REC" & contRecibos.ToString.PadLeft(3, "0")
        writer.WriteStartElement("InstrId")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteStartElement("EndToEndId")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()
        ' Same decimal handling as CtrlSum; the CtrlSum sum in the header comes from
        ' mregRem.Importe and is not recomputed from these amounts.
        strtemp = Format(mregRec.Importe, "###0.00")
        strtemp = strtemp.Replace(",", ".")
        writer.WriteStartElement("InstdAmt")

        writer.WriteAttributeString("Ccy", "EUR")

        writer.WriteString(strtemp)
        writer.WriteEndElement()

        'Datos de la operacion domiciliada y del deudor
        writer.WriteStartElement("DrctDbtTx")
        writer.WriteStartElement("MndtRltdInf")

        ' Mandate reference and signing date come per client from the row's MandatoRef and
        ' MandatoFecha columns.
        strtemp = mregCli.MandatoRef
        writer.WriteStartElement("MndtId")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        strtemp = Format(mregCli.MandatoFecha, "yyyy-MM-dd")
        writer.WriteStartElement("DtOfSgntr")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        strtemp = "false"
        writer.WriteStartElement("AmdmntInd")
        writer.WriteString(strtemp)

        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("DbtrAgt")
        writer.WriteStartElement("FinInstnId")

        strtemp = mregCli.BIC
        writer.WriteStartElement("BIC")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("Dbtr")
        ' The debtor name and the remittance text below go through CaracteresSEPA, while the IBAN
        ' and BIC values are written as stored.
        strtemp = CaracteresSEPA(mregCli.Cuenta)
        writer.WriteStartElement("Nm")
        writer.WriteString(strtemp)
        writer.WriteEndElement()

        writer.WriteEndElement()

        writer.WriteStartElement("DbtrAcct")
        writer.WriteStartElement("Id")

        strtemp = mregCli.IBAN
        writer.WriteStartElement("IBAN")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("RmtInf")
        strtemp = CaracteresSEPA(mregRec.numero)
        writer.WriteStartElement("Ustrd")
        writer.WriteString(strtemp)
        writer.WriteEndElement()
        writer.WriteEndElement()
        ' Closes DrctDbtTxInf, leaving the writer positioned inside PmtInf for the next receipt or
        ' the block close.
        writer.WriteEndElement()

    End Sub

#End Region

End Class

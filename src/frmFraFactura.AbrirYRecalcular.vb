' Loads a stored invoice from MySQL into the form, recomputes its totals, and resets the form for
' a new invoice, all through shared form fields (mregFra, mregFP, mregCli, the LIva rate table and
' the tBase/tIva/tImporte/tImpRet/tRet totals). AbrirFactura reads the invoice, its payment
' method, client, detail lines, receipts and delivery notes one after another into a single reused
' DataSet, clearing its tables between queries. It then calls Recalcular, which sums dgvDetalles
' into per-rate VAT buckets, fills the summary labels and dgvIvas, and builds the installment grid
' only when chkVtos is checked. NuevaFactura proposes the next number and date, loads default
' payment terms and blank lines, and leaves installments enabled for recalculation.
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.Data.OleDb

Imports System.Net.Mail
Imports MITyCLibAPI
Imports MITyCLibCert
Imports MITyCLibTrust
Imports MITyCLibXADES
Imports eFacturaBase
Imports eFacturaTrait
Imports eFacturaEnums
Imports Org.Mitic.Tr32ws.Bean
Imports Org.Mitic.Tr32ws.Impl
Imports Org.Mitic.Tr32ws.Common
Imports facturae

Partial Public Class frmFraFactura
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Rebuilds every total from scratch out of dgvDetalles, so it can be called after any line
   ''' edit. Each amount passes through FormatNum with 2 decimals before it is accumulated.
   ''' </summary>
   Private Sub Recalcular()
      Dim Imp As Double, Iva As Double, Tot As Double
      Dim Ret As Single, ImpRet As Double

      Dim Iva_Id As Double
      Dim x As Integer, xi As Integer

      Dim oRow As DataGridViewRow

      Imp = 0
      Iva = 0
      Tot = 0
      Ret = 0
      ImpRet = 0

      tBase = 0
      tIva = 0
      tImporte = 0

      ' Clears the per-rate accumulators kept in LIva; their rates and surcharge percentages stay
      ' as they are.
      For x = 0 To UBound(LIva)
         LIva(x).Base = 0
         LIva(x).cIva = 0
         LIva(x).cRec = 0
      Next

      Dim PImp As Double, PIva As Double

      ' If a row throws, the remaining rows are skipped and the totals keep only the rows read
      ' before it.
      Try
         For Each oRow In dgvDetalles.Rows
            PImp = ValCDbl(oRow.Cells("Importe").Value)
            Iva_Id = ValCDbl(oRow.Cells("Iva_Id").Value)
            PIva = ValCDbl(oRow.Cells("Iva").Value)

            Imp = FormatNum(PImp, 2, True)
            Iva = 0

            ' Lines with no VAT id (0 or blank, as on text-only lines) add to the base but carry
            ' no VAT.
            If Iva_Id > 0 Then
               For x = 0 To UBound(LIva)
                  If Iva_Id = LIva(x).Iva_Id Then
                     Iva = Imp * LIva(x).Iva / 100
                     Iva = FormatNum(Iva, 2, True)
                     LIva(x).Base += Imp
                     LIva(x).cIva += Iva
                     If mregFra.RIva_Id = 2 Then ' Si está acogido a Recargo de Equivalencia
                        ' The surcharge is rounded on the rate's running total rather than per
                        ' line, so the line shares always add up to the rounded bucket. Example:
                        ' cRec 1.04, then a 100.00 line at Rec 5.2 gives cRec 6.24, and this
                        ' line's Iva gains 5.20.
                        Iva -= LIva(x).cRec
                        LIva(x).cRec += Imp * LIva(x).Rec / 100
                        LIva(x).cRec = FormatNum(LIva(x).cRec, 2, True)
                        ' The line's share of the running surcharge (new total less the old) is
                        ' folded into the line's VAT, so tIva and the VAT label include it.
                        ' dgvIvas still shows it in a separate column.
                        Iva += LIva(x).cRec
                     End If
                  End If
               Next
            End If

            Tot = Imp + Iva
            Tot = FormatNum(Tot, 2, True)

            tBase += Imp
            tIva += Iva
            tImporte += Tot

         Next
      Catch ex As Exception

      End Try

      ' tImporte from the loop is discarded; the total is recomputed below from the rounded base
      ' and VAT.
      tBase = FormatNum(tBase, 2, True)
      tIva = FormatNum(tIva, 2, True)

      Ret = ValCDbl(txtRet.Text)
      Ret = FormatNum(Ret, 2, True)

      ' Retention applies to the whole base, not per line. Example: base 1000.00, Ret 15 gives
      ' tImpRet 150.00; with tIva 210.00 the total is 1060.00.
      ImpRet = tBase * Ret / 100
      tImpRet = FormatNum(ImpRet, 2, True)

      ' tRet keeps the percentage, while tImpRet holds the amount.
      tRet = Ret

      tImporte = tBase + tIva - tImpRet
      tImporte = FormatNum(tImporte, 2, True)

      lblBaseImponible.Text = Format(tBase, "#,##0.00")
      lblIva.Text = Format(tIva, "#,##0.00")
      lblImpRet.Text = Format(tImpRet, "#,##0.00")
      lblTotalFra.Text = Format(tImporte, "#,##0.00")

      dgvIvas.Rows.Clear()

      ' xi is the dgvIvas row index, advanced only for rates that received some base, so unused
      ' rates get no row.
      xi = -1
      For x = 0 To UBound(LIva)
         If LIva(x).Base <> 0 Then
            dgvIvas.Rows.Add()
            xi += 1
            dgvIvas.Item("Base", xi).Value = LIva(x).Base
            dgvIvas.Item("Iva", xi).Value = LIva(x).Iva
            dgvIvas.Item("cIva", xi).Value = LIva(x).cIva
            dgvIvas.Item("Rec", xi).Value = LIva(x).Rec
            dgvIvas.Item("cRec", xi).Value = LIva(x).cRec
         End If
      Next
      dgvIvas.ClearSelection()

      ' AbrirFactura clears chkVtos before calling this, so stored receipts are not overwritten by
      ' generated ones.
      If chkVtos.Checked Then
         dgvVtos.Rows.Clear()

         ' A zero total leaves the installment grid empty.
         If tImporte <> 0 Then

            ' FP_Id 0 means no payment method is set; the default is copied into the form and the
            ' invoice record.
            If mregFP.FP_Id = 0 Then
               mregFP.FP_Id = regFPdef.FP_Id
               mregFP.Nombre = regFPdef.Nombre
               mregFP.Plazos = regFPdef.Plazos
               mregFP.PDias = regFPdef.PDias
               mregFP.MDias = regFPdef.MDias
               mregFP.DM = regFPdef.DM

               mregFra.FP_Id = regFPdef.FP_Id
               txtFP.Text = regFPdef.Nombre
            End If

            Dim fVto As Date, impVto As Double, impAcumVtos As Double

            ' The first due date is the invoice date plus PDias units of the DM interval; later
            ' ones follow every MDias units.
            fVto = CDate(txtFechaFra.Text)
            fVto = DateAdd(mregFP.DM, mregFP.PDias, fVto)

            impVto = tImporte / mregFP.Plazos
            impVto = FormatNum(impVto, 2, True)

            dgvVtos.RowCount = mregFP.Plazos

            For x = 0 To mregFP.Plazos - 1
               dgvVtos.Item("NPlazo", x).Value = x + 1
               dgvVtos.Item("TPlazo", x).Value = mregFP.Plazos
               ' The last installment takes the remainder so the installments add up exactly to
               ' the total. Example: 100.00 over 3 gives 33.33, 33.33, 33.34.
               If x = mregFP.Plazos - 1 Then
                  impVto = tImporte - impAcumVtos
               End If
               impAcumVtos += impVto
               dgvVtos.Item("ImpVto", x).Value = impVto
               dgvVtos.Item("FechaVto", x).Value = fVto

               fVto = DateAdd(mregFP.DM, mregFP.MDias, fVto)

            Next
            dgvVtos.ClearSelection()

         End If
      End If

   End Sub


   ''' <summary>
   ''' Resets the invoice date to dateEjer and marks the form as modified.
   ''' </summary>
   Private Sub btnFechaFra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFechaFra.Click

      txtFechaFra.Text = dateEjer

      mFichaChange = True

   End Sub

   ''' <summary>
   ''' Fills the form from the invoice with this number; when none exists, numFactura is set to 0
   ''' for the caller and the form is left untouched.
   ''' </summary>
   Private Sub AbrirFactura(ByRef numFactura As Long)
      Dim sql As String
      Dim myData As MySqlDataAdapter
      Dim myDSet As DataSet
      Dim ii As Integer
      Dim iRow As DataRow

      Try
         Me.Cursor = Cursors.WaitCursor

         myDSet = New DataSet

         sql = "SELECT * FROM Facturas WHERE Numero = " & numFactura.ToString
         myData = New MySqlDataAdapter(sql, myConn)
         myData.Fill(myDSet, "Facturas")

         ' Jumping to Salir still restores the cursor and clears the change flags.
         If myDSet.Tables("Facturas").Rows.Count = 0 Then
            numFactura = 0
            GoTo Salir
         End If

         With myDSet.Tables("Facturas").Rows(0)
            mregFra.Fra_Id = .Item("Fra_Id")
            mregFra.numero = .Item("Numero")
            mregFra.fecha = .Item("Fecha")
            mregFra.Cl_Id = .Item("Cl_Id")
            mregFra.Ret = .Item("Ret")
            mregFra.ObservFra = ValString(.Item("ObservFra"), 0, "")
            mregFra.ObservFraImpr = ValString(.Item("ObservFraImpr"), 0, "")
            mregFra.FP_Id = .Item("FP_Id")
            mregFra.RIva_Id = .Item("RIva_Id")
         End With

         txtNumFra.Text = Format(mregFra.numero, "0000")
         txtFechaFra.Text = mregFra.fecha
         txtRet.Text = Format(mregFra.Ret, "#,##0.00")
         txtObservFacturaInt.Text = mregFra.ObservFra
         txtObservFacturaImp.Text = mregFra.ObservFraImpr

         Try
            ' Emptying the tables lets the same DataSet take the next query under a new table
            ' name.
            myDSet.Tables.Clear()
            myData.Dispose()
         Catch ex As Exception

         End Try

         sql = "SELECT * FROM FP WHERE FP_Id = " & mregFra.FP_Id.ToString
         myData = New MySqlDataAdapter(sql, myConn)
         myData.Fill(myDSet, "FP")

         ' A payment method that no longer exists falls back to the default terms.
         If myDSet.Tables("FP").Rows.Count = 0 Then
            mregFP.FP_Id = regFPdef.FP_Id
            mregFP.Nombre = regFPdef.Nombre
            mregFP.Plazos = regFPdef.Plazos
            mregFP.PDias = regFPdef.PDias
            mregFP.MDias = regFPdef.MDias
            mregFP.DM = regFPdef.DM
         Else
            With myDSet.Tables("FP").Rows(0)
               mregFP.FP_Id = .Item("FP_Id")
               mregFP.Nombre = .Item("Nombre")
               mregFP.Plazos = .Item("Plazos")
               mregFP.PDias = .Item("PDias")
               mregFP.MDias = .Item("MDias")
               mregFP.DM = .Item("DM")
            End With
         End If

         txtFP.Text = mregFP.Nombre

         Try
            myDSet.Tables.Clear()
            myData.Dispose()
         Catch ex As Exception

         End Try

         sql = "SELECT * FROM Clientes WHERE Cl_Id = " & mregFra.Cl_Id.ToString
         myData = New MySqlDataAdapter(sql, myConn)
         myData.Fill(myDSet, "Clientes")

         ' The client row is read without a row check; when none exists, Rows(0) throws and the
         ' outer handler reports it.
         With myDSet.Tables("Clientes").Rows(0)
            mregCli.Cl_Id = .Item("Cl_Id")
            mregCli.Codigo = .Item("Codigo")
            mregCli.Cuenta = .Item("Cuenta")
            mregCli.Nombre = .Item("Nombre")
            mregCli.Apellido1 = .Item("Apellido1")
            mregCli.Apellido2 = .Item("Apellido2")
            mregCli.Direccion = .Item("Direccion")
            mregCli.Poblacion = .Item("Poblacion")
            mregCli.CodPostal = .Item("CodPostal")
            mregCli.Provincia = .Item("Provincia")
            mregCli.NIF = .Item("NIF")
            mregCli.Banco = .Item("Banco")
            mregCli.BIC = ValString(.Item("BIC"), 0, "")
            mregCli.IBAN = ValString(.Item("IBAN"), 0, "")
            mregCli.ObservInt = ValString(.Item("ObservInt"), 0, "")
         End With

         txtCliCodigo.Text = mregCli.Codigo
         txtCliNombre.Text = mregCli.Cuenta
         txtCliDireccion.Text = mregCli.Direccion
         txtCliNIF.Text = mregCli.NIF
         txtBanco.Text = mregCli.Banco
         txtBIC.Text = mregCli.BIC
         txtIBAN.Text = mregCli.IBAN
         txtObservCliente.Text = mregCli.ObservInt

         Try
            myDSet.Tables.Clear()
            myData.Dispose()
         Catch ex As Exception

         End Try

         ' Inner joins drop detail lines whose product, family or VAT id has no matching row.
         sql = "SELECT Detalles.LineaFra,Detalles.Doc,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe,Detalles.Iva_Id,Iva.Iva,Detalles.Fra_Id,Detalles.Alb_Id,Detalles.LineaAlb"
         sql += " FROM Iva INNER JOIN"
         sql += " (Detalles INNER JOIN"
         sql += " (Productos INNER JOIN Familias"
         sql += " ON Productos.Fam_Id = Familias.Fam_Id)"
         sql += " ON Detalles.Prod_Id = Productos.Prod_Id)"
         sql += " ON Iva.Iva_Id = Detalles.Iva_Id"
         sql += " WHERE Detalles.Fra_Id=" & mregFra.Fra_Id.ToString
         sql += " ORDER BY Detalles.LineaFra;"

         myData = New MySqlDataAdapter(sql, myConn)
         myData.Fill(myDSet, "coDetalles")

         dgvDetalles.RowCount = 0
         dgvDetalles.RowCount = myDSet.Tables("coDetalles").Rows.Count

         ii = -1
         For Each iRow In myDSet.Tables("coDetalles").Rows
            ii = ValCDbl(iRow.Item("LineaFra")) - 1
            If ii > dgvDetalles.RowCount - 1 Then dgvDetalles.RowCount = ii + 1
            If ii >= 0 Then
               dgvDetalles.Item("LineaFra", ii).Value = iRow.Item("LineaFra")
               dgvDetalles.Item("Doc", ii).Value = iRow.Item("Doc")
               dgvDetalles.Item("Fam_Id", ii).Value = iRow.Item("Fam_Id")
               dgvDetalles.Item("Fam", ii).Value = iRow.Item("Nombre")
               dgvDetalles.Item("Prod_Id", ii).Value = iRow.Item("Prod_Id")
               dgvDetalles.Item("Codigo", ii).Value = iRow.Item("Codigo")
               dgvDetalles.Item("Concepto", ii).Value = iRow.Item("Concepto")
               dgvDetalles.Item("LineaAlb", ii).Value = iRow.Item("LineaAlb")
               dgvDetalles.Item("Fra_Id", ii).Value = iRow.Item("Fra_Id")
               dgvDetalles.Item("Alb_Id", ii).Value = iRow.Item("Alb_Id")

               ' Lines of the TEXT family keep only descriptive columns, so Recalcular finds no
               ' amount or VAT id on them.
               If iRow.Item("Nombre") <> "TEXT" Then
                  dgvDetalles.Item("Unidades", ii).Value = iRow.Item("Unidades")
                  dgvDetalles.Item("Precio", ii).Value = iRow.Item("Precio")
                  dgvDetalles.Item("Dto", ii).Value = iRow.Item("Dto")
                  dgvDetalles.Item("Importe", ii).Value = iRow.Item("Importe")
                  dgvDetalles.Item("Iva_Id", ii).Value = iRow.Item("Iva_Id")
                  dgvDetalles.Item("Iva", ii).Value = iRow.Item("Iva")
               End If
            End If
         Next

         Try
            myDSet.Tables.Clear()
            myData.Dispose()
         Catch ex As Exception

         End Try

         ' Lines are renumbered consecutively after placement, closing any gaps, and a blank Doc
         ' becomes "T".
         For Each oRow As DataGridViewRow In dgvDetalles.Rows
            oRow.Cells("LineaFra").Value = oRow.Index + 1
            If ValString(oRow.Cells("Doc").Value, 0, "") = "" Then oRow.Cells("Doc").Value = "T"
         Next

         ' Unchecking first keeps Recalcular from generating installments; the saved receipts are
         ' loaded next instead.
         chkVtos.Checked = False
         Recalcular()

         ' 07-02-2014. SI SE GRABA UNA FACTURA ABIERTA DESDE OTRA, PEIRDE LOS VENCIMIENTOS. LOS MUESTRO POR SI SE GRABA
         ' 01-04-2014. MUESTRA LOS VENCIMIENTOS MANUALMENTE MODIFICADOS

         sql = "SELECT Vto,NPlazo,TPlazo,Importe FROM Recibos WHERE Fra_Id = " & mregFra.Fra_Id.ToString
         sql += " ORDER BY Vto;"
         myData = New MySqlDataAdapter(sql, myConn)
         myData.Fill(myDSet, "Recibos")

         dgvVtos.RowCount = 0
         dgvVtos.RowCount = myDSet.Tables("Recibos").Rows.Count

         ii = 0
         For Each iRow In myDSet.Tables("Recibos").Rows
            dgvVtos.Item("FechaVto", ii).Value = iRow.Item("Vto")
            dgvVtos.Item("NPlazo", ii).Value = iRow.Item("NPlazo")
            dgvVtos.Item("TPlazo", ii).Value = iRow.Item("TPlazo")
            dgvVtos.Item("ImpVto", ii).Value = iRow.Item("Importe")
            ii += 1
         Next

         dgvVtos.ClearSelection()

         Try
            myDSet.Tables.Clear()
            myData.Dispose()
         Catch ex As Exception

         End Try

         ' Delivery notes are matched by invoice number (FraNum), not by Fra_Id.
         sql = "SELECT * FROM Albaranes WHERE FraNum = " & mregFra.numero.ToString
         myData = New MySqlDataAdapter(sql, myConn)
         myData.Fill(myDSet, "Albaranes")

         dgvAlbaranes.RowCount = 0
         dgvAlbaranes.RowCount = myDSet.Tables("Albaranes").Rows.Count

         ii = 0
         For Each iRow In myDSet.Tables("Albaranes").Rows
            dgvAlbaranes.Item("Numero", ii).Value = iRow.Item("Numero")
            dgvAlbaranes.Item("Fecha", ii).Value = iRow.Item("Fecha")
            dgvAlbaranes.Item("Base", ii).Value = iRow.Item("Base")
            dgvAlbaranes.Item("Importe", ii).Value = iRow.Item("Importe")
            ii += 1
         Next

      Catch ex As Exception
         ' Any failure aborts the remaining loads and shows the message; the cleanup below still
         ' runs.
         MsgBox(ex.Message)
      End Try

' Reached both after a normal load and when the invoice was not found.
Salir:

      Me.Cursor = Cursors.Default

      Try
         myDSet.Tables.Clear()
         myDSet.Dispose()
         myData.Dispose()
      Catch ex As Exception

      End Try

      ' The freshly loaded data counts as unchanged.
      mFichaChange = False
      mNumFraChange = False

   End Sub


   Private Sub NuevaFactura()
      Dim sql As String
      Dim iComm As MySqlCommand
      Dim oDat As DateTime
      Dim oNumFra As Long

      Me.Cursor = Cursors.WaitCursor

      Try
         ' The next number is the highest stored one plus one, and the date defaults to the latest
         ' invoice date. On an empty table Max returns NULL, the conversion to Long throws, and
         ' the handler starts at number 1 with dateEjer.
         sql = "SELECT Max(Numero) AS MaxNumero FROM Facturas"
         iComm = New MySqlCommand(sql, myConn)
         If myConn.State = ConnectionState.Closed Then
            myConn.Open()
         End If
         oNumFra = iComm.ExecuteScalar
         iComm.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
         oDat = ValCDate(iComm.ExecuteScalar, "E", dateEjer)
         oNumFra += 1
      Catch ex As Exception
         oNumFra = 1
         oDat = dateEjer
      End Try

      ' The connection is closed after these queries even if it was already open on entry.
      If myConn.State = ConnectionState.Open Then
         myConn.Close()
      End If

      txtNumFra.Text = Format(oNumFra, "00000")
      txtFechaFra.Text = oDat
      txtObservCliente.Text = ""
      txtObservFacturaInt.Text = ""
      txtObservFacturaImp.Text = ""

      txtCliCodigo.Text = ""
      txtCliNombre.Text = ""
      txtCliDireccion.Text = ""
      txtCliNIF.Text = ""
      txtRet.Text = Format(regEmp.Ret, "#,##0.00")
      txtBanco.Text = ""
      txtBIC.Text = ""
      txtIBAN.Text = ""

      ' Fra_Id 0 marks an unsaved invoice; any RIva_Id other than 2 keeps the surcharge branch in
      ' Recalcular off.
      mregFra.Fra_Id = 0
      mregFra.numero = 0
      mregFra.RIva_Id = 1
      mregFra.Cl_Id = 0
      mregCli.Cl_Id = 0
      mregFra.Ret = regEmp.Ret

      mregFP.FP_Id = regFPdef.FP_Id
      mregFP.Nombre = regFPdef.Nombre
      mregFP.Plazos = regFPdef.Plazos
      mregFP.PDias = regFPdef.PDias
      mregFP.MDias = regFPdef.MDias
      mregFP.DM = regFPdef.DM

      mregFra.FP_Id = regFPdef.FP_Id

      ' Starts with ten numbered blank lines, each with Doc "T", as AbrirFactura does for loaded
      ' lines.
      dgvDetalles.Rows.Clear()
      dgvDetalles.RowCount = 10
      For Each oRow As DataGridViewRow In dgvDetalles.Rows
         oRow.Cells("LineaFra").Value = oRow.Index + 1
         oRow.Cells("Doc").Value = "T"
      Next
      dgvIvas.Rows.Clear()
      dgvVtos.Rows.Clear()
      dgvAlbaranes.Rows.Clear()

      mFichaChange = False
      mNumFraChange = False

      lblBaseImponible.Text = "0"
      lblIva.Text = "0"
      lblTotalFra.Text = "0"

      ' Checked so Recalcular generates the installments for the new invoice.
      chkVtos.Checked = True

      TabControl1.SelectedIndex = 0

      txtNumFra.SelectionLength = txtNumFra.TextLength

      Me.Cursor = Cursors.Default

   End Sub

End Class

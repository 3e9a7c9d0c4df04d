' Empties selected database tables in three groups (general, company and temporary), each driven
' by its own button and set of check boxes. Each button asks for confirmation, shows the shared
' frmFraMensaje progress window, opens the shared connection myConn if it is closed, and runs one
' statement per checked box. After the Try block it disposes the command, closes the connection,
' hides the progress window and restores the cursor. The group boxes select or clear all of their
' boxes with one mouse click, and the Albaranes and Facturas boxes always move together.
Imports MySql.Data.MySqlClient

Public Class frmFraIniFicheros
    ''' <summary>
    ''' Recreated by each delete button; its CommandText is reused for every statement that the
    ''' button runs.
    ''' </summary>
    Dim cmdCommand As MySqlCommand
    Dim qry As String
    ''' <summary>
    ''' Count of checked options that the last button found; it is reset to zero once the connection
    ''' is open.
    ''' </summary>
    Dim cont As Integer
    Private Sub frmFraIniFicheros_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' General tables are cleared with DELETE ... WHERE Bloq = 0, so rows whose Bloq is not zero
    ''' survive.
    ''' </summary>
    Private Sub btnBorrarFGenerales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorrarFGenerales.Click
        ' The confirmation comes before any check of the boxes, so it appears even when nothing is
        ' selected.
        If MsgBox("¿Está seguro de borrar los datos de los Ficheros seleccionados?", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            Cursor = Cursors.WaitCursor

            frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Generales"
            frmFraMensaje.Show()

            cmdCommand = New MySqlCommand
            cmdCommand.Connection = myConn

            ' The connection is opened only if it is closed, so an open connection is reused; it
            ' is closed again after the Try block either way.
            If myConn.State = ConnectionState.Closed Then myConn.Open()

            cont = 0

            ' Each checked box adds one to cont; for example, checking Tipos de IVA and Formas de
            ' pago gives cont = 2.
            If chkTiposIva.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Generales" & vbCrLf & vbCrLf & _
                    "Fichero TIPOS DE IVA"
                cmdCommand.CommandText = "DELETE FROM Iva WHERE Bloq = 0"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkFP.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Generales" & vbCrLf & vbCrLf & _
                    "Fichero FORMAS DE PAGO"
                cmdCommand.CommandText = "DELETE FROM FP WHERE Bloq = 0"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkCuentasIngresos.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Generales" & vbCrLf & vbCrLf & _
                    "Fichero CUENTAS DE INGRESOS"
                cmdCommand.CommandText = "DELETE FROM CoIngresos WHERE Bloq = 0"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkCuentasGastos.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Generales" & vbCrLf & vbCrLf & _
                    "Fichero CUENTAS DE GASTOS"
                cmdCommand.CommandText = "DELETE FROM CoGastos WHERE Bloq = 0"
                cmdCommand.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' The cleanup sits outside the Try, so it runs after success and after a caught exception
        ' alike.
        cmdCommand.Dispose()
        If myConn.State = ConnectionState.Open Then myConn.Close()
        frmFraMensaje.Close()
        Cursor = Cursors.Default

        ' The "nothing selected" notice is shown only after the progress window closes and the
        ' connection is released, because cont is known only then.
        If cont = 0 Then
            MsgBox("No hay Ficheros seleccionados" & vbCrLf & vbCrLf & _
                   "Seleccione los Ficheros que desea Borrrar")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Company tables mix two modes: Clientes, Proveedores, campaigns and fixed assets are emptied
    ''' with TRUNCATE, which removes every row, while Productos and Familias keep rows with Bloq not
    ''' zero.
    ''' </summary>
    Private Sub btnBorrarFEmpresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorrarFEmpresa.Click
        If MsgBox("¿Está seguro de borrar los datos de los Ficheros seleccionados?", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            Cursor = Cursors.WaitCursor

            frmFraMensaje.lblMensaje.Text = "Borrando Ficheros de Empresa"
            frmFraMensaje.Show()

            cmdCommand = New MySqlCommand
            cmdCommand.Connection = myConn

            If myConn.State = ConnectionState.Closed Then myConn.Open()

            cont = 0

            If chkClientes.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros de Empresa" & vbCrLf & vbCrLf & _
                    "Fichero CLIENTES"
                ' TRUNCATE removes every row, with no Bloq filter.
                cmdCommand.CommandText = "TRUNCATE TABLE Clientes"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkProveedores.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros de Empresa" & vbCrLf & vbCrLf & _
                    "Fichero PROVEEDORES"
                cmdCommand.CommandText = "TRUNCATE TABLE Proveedores"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkProductos.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros de Empresa" & vbCrLf & vbCrLf & _
                    "Fichero PRODUCTOS"
                cmdCommand.CommandText = "DELETE FROM Productos WHERE Bloq = 0"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkFamilias.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros de Empresa" & vbCrLf & vbCrLf & _
                    "Fichero FAMILIAS"
                cmdCommand.CommandText = "DELETE FROM Familias WHERE Bloq = 0"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkCampañas.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros de Empresa" & vbCrLf & vbCrLf & _
                    "Fichero CAMPAÑAS"

                ' One checkbox empties two tables, CDFra and then CFra; if the second fails, the
                ' first is already empty.
                cmdCommand.CommandText = "TRUNCATE TABLE CDFra"
                cmdCommand.ExecuteNonQuery()
                cmdCommand.CommandText = "TRUNCATE TABLE CFra"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkInmovilizado.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros de Empresa" & vbCrLf & vbCrLf & _
                    "Fichero INMOVILIZADO"
                ' As with campaigns, LAmort is emptied before Inmov under a single count.
                cmdCommand.CommandText = "TRUNCATE TABLE LAmort"
                cmdCommand.ExecuteNonQuery()
                cmdCommand.CommandText = "TRUNCATE TABLE Inmov"
                cmdCommand.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        cmdCommand.Dispose()
        If myConn.State = ConnectionState.Open Then myConn.Close()
        frmFraMensaje.Close()
        Cursor = Cursors.Default

        If cont = 0 Then
            MsgBox("No hay Ficheros seleccionados" & vbCrLf & vbCrLf & _
                   "Seleccione los Ficheros que desea Borrrar")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Every temporary table is emptied with TRUNCATE, so no rows are kept.
    ''' </summary>
    Private Sub btnBorrarFTemporales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorrarFTemporales.Click
        If MsgBox("¿Está seguro de borrar los datos de los Ficheros seleccionados?", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            Cursor = Cursors.WaitCursor

            frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Temporales"
            frmFraMensaje.Show()

            cmdCommand = New MySqlCommand
            cmdCommand.Connection = myConn

            If myConn.State = ConnectionState.Closed Then myConn.Open()

            cont = 0

            If chkLibIngresos.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Temporales" & vbCrLf & vbCrLf & _
                    "Fichero LIBRO DE INGRESOS"
                ' The book of income clears LIIva and then LibIngresos, and the book of expenses
                ' does the same with LGIva and LibGastos.
                cmdCommand.CommandText = "TRUNCATE TABLE LIIva"
                cmdCommand.ExecuteNonQuery()
                cmdCommand.CommandText = "TRUNCATE TABLE LibIngresos"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkLibGastos.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Temporales" & vbCrLf & vbCrLf & _
                    "Fichero LIBRO DE GASTOS"
                cmdCommand.CommandText = "TRUNCATE TABLE LGIva"
                cmdCommand.ExecuteNonQuery()
                cmdCommand.CommandText = "TRUNCATE TABLE LibGastos"
                cmdCommand.ExecuteNonQuery()
            End If

            If chkRecibos.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Temporales" & vbCrLf & vbCrLf & _
                    "Fichero RECIBOS"
                cmdCommand.CommandText = "TRUNCATE TABLE Recibos"
                cmdCommand.ExecuteNonQuery()
            End If

            ' Either box triggers this branch, and it adds only one to cont; Detalles, Facturas
            ' and Albaranes are emptied together, in that order.
            If chkAlbaranes.Checked Or chkFacturas.Checked Then
                cont += 1
                frmFraMensaje.lblMensaje.Text = "Borrando Ficheros Temporales" & vbCrLf & vbCrLf & _
                    "Ficheros ALBARANES Y FACTURAS"
                cmdCommand.CommandText = "TRUNCATE TABLE Detalles"
                cmdCommand.ExecuteNonQuery()
                cmdCommand.CommandText = "TRUNCATE TABLE Facturas"
                cmdCommand.ExecuteNonQuery()
                cmdCommand.CommandText = "TRUNCATE TABLE Albaranes"
                cmdCommand.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        cmdCommand.Dispose()
        If myConn.State = ConnectionState.Open Then myConn.Close()
        frmFraMensaje.Close()
        Cursor = Cursors.Default

        If cont = 0 Then
            MsgBox("No hay Ficheros seleccionados" & vbCrLf & vbCrLf & _
                   "Seleccione los Ficheros que desea Borrrar")
            Exit Sub
        End If
    End Sub

    Private Sub grpTemporales_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grpTemporales.MouseClick
        ' A left click checks every box in the temporary group, and any other button clears them
        ' all. Because of the Albaranes–Facturas link below, setting one of those boxes already
        ' sets the other.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            chkAlbaranes.Checked = True
            chkFacturas.Checked = True
            chkRecibos.Checked = True
            chkLibIngresos.Checked = True
            chkLibGastos.Checked = True
        Else
            chkAlbaranes.Checked = False
            chkFacturas.Checked = False
            chkRecibos.Checked = False
            chkLibIngresos.Checked = False
            chkLibGastos.Checked = False
        End If
    End Sub

    Private Sub grpEmpresa_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grpEmpresa.MouseClick
        ' A left click selects all six company boxes, and any other mouse button deselects them.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            chkClientes.Checked = True
            chkProveedores.Checked = True
            chkProductos.Checked = True
            chkFamilias.Checked = True
            chkCampañas.Checked = True
            chkInmovilizado.Checked = True
        Else
            chkClientes.Checked = False
            chkProveedores.Checked = False
            chkProductos.Checked = False
            chkFamilias.Checked = False
            chkCampañas.Checked = False
            chkInmovilizado.Checked = False
        End If
    End Sub

    Private Sub grpBase_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grpBase.MouseClick
        ' A left click selects all four general boxes, and any other mouse button deselects them.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            chkTiposIva.Checked = True
            chkFP.Checked = True
            chkCuentasIngresos.Checked = True
            chkCuentasGastos.Checked = True
        Else
            chkTiposIva.Checked = False
            chkFP.Checked = False
            chkCuentasIngresos.Checked = False
            chkCuentasGastos.Checked = False
        End If
    End Sub

    Private Sub chkAlbaranes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlbaranes.CheckedChanged
        ' Mirrors Facturas to Albaranes. CheckedChanged fires only when the value actually
        ' changes, so the paired handler stops after one round trip instead of looping.
        chkFacturas.Checked = chkAlbaranes.Checked
    End Sub

    Private Sub chkFacturas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFacturas.CheckedChanged
        ' Counterpart of the handler above, so that checking or unchecking either box leaves both
        ' equal, matching the combined branch in the temporary-delete button.
        chkAlbaranes.Checked = chkFacturas.Checked
    End Sub


End Class

' Sustituto del programa PDFCreator: su objeto de automatizacion "PDFCreator.clsPDFCreator" (la
' interfaz _clsPDFCreator de src/MdiEx.vb), que aqui no existe. La impresora PDFCreator es la de
' CUPS con cups-pdf (tools/printer.sh); este objeto hace lo que hace el programa con cada trabajo:
' recoge el PDF que cups-pdf deja en su carpeta (Out de /etc/cups/cups-pdf.conf) y, con UseAutosave,
' lo guarda en AutosaveDirectory con el nombre AutosaveFilename.
Imports System.Runtime.InteropServices

Namespace Global.PDFCreator
    <ProgId("PDFCreator.clsPDFCreator")>
    Public Class clsPDFCreator
        Implements _clsPDFCreator

        Private ReadOnly opciones As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private carpeta As String
        Private vistos As New HashSet(Of String)
        Private parado As Boolean

        Public Function cStart(Optional ByVal Params As String = Nothing, Optional ByVal ForceInitialize As Boolean = False) As Boolean Implements _clsPDFCreator.cStart
            carpeta = "/var/spool/cups-pdf/${USER}"
            If IO.File.Exists("/etc/cups/cups-pdf.conf") Then
                For Each linea In IO.File.ReadAllLines("/etc/cups/cups-pdf.conf")
                    If linea.StartsWith("Out ") Then carpeta = linea.Substring(4).Trim()
                Next
            End If
            carpeta = carpeta.Replace("${HOME}", Environment.GetEnvironmentVariable("HOME")).Replace("${USER}", Environment.UserName)
            cClearCache()
            Return True
        End Function

        ''' <summary>Lo que ya esta en la carpeta de cups-pdf no es de los trabajos que vienen.</summary>
        Public Sub cClearCache() Implements _clsPDFCreator.cClearCache
            vistos = New HashSet(Of String)(Pdfs())
        End Sub

        Default Public Property cOption(ByVal PropertyName As String) As Object Implements _clsPDFCreator.cOption
            Get
                Return If(opciones.ContainsKey(PropertyName), opciones(PropertyName), Nothing)
            End Get
            Set(ByVal value As Object)
                opciones(PropertyName) = value
            End Set
        End Property

        Public Property cPrinterStop As Boolean Implements _clsPDFCreator.cPrinterStop
            Get
                Return parado
            End Get
            Set(ByVal value As Boolean)
                parado = value
            End Set
        End Property

        ''' <summary>
        ''' Trabajos de la impresora PDFCreator que CUPS aun no ha terminado. Con la cola vacia los
        ''' PDF nuevos ya estan escritos y se guardan como dicen las opciones.
        ''' </summary>
        Public ReadOnly Property cCountOfPrintjobs As Integer Implements _clsPDFCreator.cCountOfPrintjobs
            Get
                Dim p As New Process
                p.StartInfo = New ProcessStartInfo("lpstat", "-o PDFCreator") With {.UseShellExecute = False, .RedirectStandardOutput = True}
                p.Start()
                Dim n = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
                p.WaitForExit()
                If n = 0 AndAlso Not parado Then Guardar()
                Return n
            End Get
        End Property

        Public Function cClose() As Boolean Implements _clsPDFCreator.cClose
            Return True
        End Function

        Private Function Pdfs() As String()
            If carpeta Is Nothing OrElse Not IO.Directory.Exists(carpeta) Then Return New String() {}
            Return IO.Directory.GetFiles(carpeta, "*.pdf")
        End Function

        Private Sub Guardar()
            For Each archivo In Pdfs()
                If vistos.Contains(archivo) Then Continue For
                vistos.Add(archivo)
                If CStr(cOption("UseAutosave") & "") <> "1" Then Continue For
                Dim nombre = CStr(cOption("AutosaveFilename") & "")
                If nombre = "" Then nombre = IO.Path.GetFileNameWithoutExtension(archivo)
                If Not nombre.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase) Then nombre &= ".pdf"
                Dim dir = CStr(cOption("AutosaveDirectory") & "")
                If CStr(cOption("UseAutosaveDirectory") & "") <> "1" OrElse dir = "" Then dir = carpeta
                Dim destino = IO.Path.Combine(dir, nombre)
                If IO.File.Exists(destino) Then IO.File.Delete(destino)
                IO.File.Move(archivo, destino)
            Next
        End Sub
    End Class
End Namespace

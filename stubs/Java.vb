' Stand-in for the Java class library as the program reached it through IKVM (java.io, java.util,
' java.security, java.security.cert, org.w3c.dom, javax.xml.parsers), which cannot be had here.
' Only the members that modFraJavaFacturae.vb, FirmarFacturaeXML (frmFraEmiFras.vb) and
' frmFraSelCerificado.vb call, done with the .NET classes that do the same work.
Imports System.Security.Cryptography.X509Certificates

Namespace Global.java.io
    ' A stream is read whole when it is made, so no file stays open (the callers never close theirs).
    Public MustInherit Class InputStream
        Friend Datos As Byte()
    End Class
    Public MustInherit Class OutputStream
        Friend Flujo As Global.System.IO.Stream
    End Class
    Public Class FileInputStream
        Inherits InputStream
        Public Sub New(ByVal path As String)
            Datos = Global.System.IO.File.ReadAllBytes(path)
        End Sub
    End Class
    Public Class ByteArrayInputStream
        Inherits InputStream
        Public Sub New(ByVal b As Byte())
            Datos = b
        End Sub
    End Class
    Public Class BufferedInputStream
        Inherits InputStream
        Public Sub New(ByVal s As InputStream)
            Datos = s.Datos
        End Sub
    End Class
    Public Class FileOutputStream
        Inherits OutputStream
        Public Sub New(ByVal path As String)
            Flujo = New Global.System.IO.FileStream(path, Global.System.IO.FileMode.Create, Global.System.IO.FileAccess.Write)
        End Sub
        Public Sub close()
            Flujo.Close()
        End Sub
    End Class
End Namespace

Namespace Global.java.util
    Public Interface List
        Function size() As Integer
        Function [get](ByVal i As Integer) As Object
    End Interface
    Friend Class ArrayList
        Implements List
        Friend ReadOnly Elementos As New Global.System.Collections.Generic.List(Of Object)
        Public Function size() As Integer Implements List.size
            Return Elementos.Count
        End Function
        Public Function [get](ByVal i As Integer) As Object Implements List.get
            Return Elementos(i)
        End Function
    End Class
End Namespace

Namespace Global.java.security
    Public Interface PrivateKey
    End Interface
    ' The private key of a certificate, as .NET holds it.
    Friend Class ClavePrivada
        Implements PrivateKey
        Friend ReadOnly Clave As Global.System.Security.Cryptography.RSA
        Friend Sub New(ByVal clave As Global.System.Security.Cryptography.RSA)
            Me.Clave = clave
        End Sub
    End Class
    Public Class Provider
    End Class
    ' A PKCS#12 key store: its certificates, with their private keys where the file has them.
    Public Class KeyStore
        Friend Certificados As New X509Certificate2Collection
        Public Shared Function getInstance(ByVal tipo As String) As KeyStore
            Return New KeyStore
        End Function
        ' A wrong password or a file that is not PKCS#12 throws, as in Java.
        Public Sub load(ByVal s As java.io.InputStream, ByVal pwd As Char())
            Certificados.Import(s.Datos, New String(pwd), X509KeyStorageFlags.Exportable)
        End Sub
    End Class
End Namespace

Namespace Global.java.security.cert
    Public Class X509Certificate
        Friend ReadOnly Certificado As X509Certificate2
        Friend Sub New(ByVal certificado As X509Certificate2)
            Me.Certificado = certificado
        End Sub
    End Class
End Namespace

Namespace Global.org.w3c.dom
    Public Class Document
        Friend ReadOnly Xml As Global.System.Xml.XmlDocument
        Friend Sub New(ByVal xml As Global.System.Xml.XmlDocument)
            Me.Xml = xml
        End Sub
    End Class
End Namespace

Namespace Global.javax.xml.parsers
    Public Class DocumentBuilderFactory
        Public Shared Function newInstance() As DocumentBuilderFactory
            Return New DocumentBuilderFactory
        End Function
        ' XmlDocument is always namespace aware.
        Public Sub setNamespaceAware(ByVal b As Boolean)
        End Sub
        Public Function newDocumentBuilder() As DocumentBuilder
            Return New DocumentBuilder
        End Function
    End Class
    Public Class DocumentBuilder
        ' White space is kept: the signature covers the document exactly as it was written.
        Public Function parse(ByVal s As java.io.InputStream) As org.w3c.dom.Document
            Dim doc As New Global.System.Xml.XmlDocument With {.PreserveWhitespace = True}
            doc.Load(New Global.System.IO.MemoryStream(s.Datos))
            Return New org.w3c.dom.Document(doc)
        End Function
    End Class
End Namespace

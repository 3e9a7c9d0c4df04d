' Stand-in for the Java/MITyC signing libraries (IKVM-built java.*, javax.xml.parsers, org.w3c.dom,
' es.mityc.*, sviudes.blogspot.com), which cannot be had here: only the members the program calls.
Namespace Global.java.io
    Public MustInherit Class InputStream
    End Class
    Public MustInherit Class OutputStream
    End Class
    Public Class FileInputStream
        Inherits InputStream
        Public Sub New(ByVal path As String)
        End Sub
    End Class
    Public Class ByteArrayInputStream
        Inherits InputStream
        Public Sub New(ByVal b As Byte())
        End Sub
    End Class
    Public Class BufferedInputStream
        Inherits InputStream
        Public Sub New(ByVal s As InputStream)
        End Sub
    End Class
    Public Class FileOutputStream
        Inherits OutputStream
        Public Sub New(ByVal path As String)
        End Sub
        Public Sub close()
        End Sub
    End Class
End Namespace
Namespace Global.java.util
    Public Interface List
        Function size() As Integer
        Function [get](ByVal i As Integer) As Object
    End Interface
End Namespace
Namespace Global.java.security
    Public Interface PrivateKey
    End Interface
    Public Class Provider
    End Class
    Public Class KeyStore
        Public Shared Function getInstance(ByVal tipo As String) As KeyStore
            Return New KeyStore
        End Function
        Public Sub load(ByVal s As java.io.InputStream, ByVal pwd As Char())
        End Sub
    End Class
End Namespace
Namespace Global.java.security.cert
    Public Class X509Certificate
    End Class
End Namespace
Namespace Global.org.w3c.dom
    Public Class Document
    End Class
End Namespace
Namespace Global.javax.xml.parsers
    Public Class DocumentBuilderFactory
        Public Shared Function newInstance() As DocumentBuilderFactory
            Return New DocumentBuilderFactory
        End Function
        Public Sub setNamespaceAware(ByVal b As Boolean)
        End Sub
        Public Function newDocumentBuilder() As DocumentBuilder
            Return New DocumentBuilder
        End Function
    End Class
    Public Class DocumentBuilder
        Public Function parse(ByVal s As java.io.InputStream) As org.w3c.dom.Document
            Return New org.w3c.dom.Document
        End Function
    End Class
End Namespace
Namespace Global.es.mityc.javasign.pkstore
    Public Interface IPassStoreKS
    End Interface
    Public Interface IPKStoreManager
        Function getSignCertificates() As java.util.List
        Function getPrivateKey(ByVal cert As java.security.cert.X509Certificate) As java.security.PrivateKey
        Function getProvider(ByVal cert As java.security.cert.X509Certificate) As java.security.Provider
    End Interface
End Namespace
Namespace Global.es.mityc.javasign.pkstore.keystore
    Public Class KSStore
        Implements es.mityc.javasign.pkstore.IPKStoreManager
        Public Sub New(ByVal ks As java.security.KeyStore, ByVal pass As es.mityc.javasign.pkstore.IPassStoreKS)
        End Sub
        Public Function getSignCertificates() As java.util.List Implements es.mityc.javasign.pkstore.IPKStoreManager.getSignCertificates
            Return Nothing
        End Function
        Public Function getPrivateKey(ByVal cert As java.security.cert.X509Certificate) As java.security.PrivateKey Implements es.mityc.javasign.pkstore.IPKStoreManager.getPrivateKey
            Return Nothing
        End Function
        Public Function getProvider(ByVal cert As java.security.cert.X509Certificate) As java.security.Provider Implements es.mityc.javasign.pkstore.IPKStoreManager.getProvider
            Return Nothing
        End Function
    End Class
End Namespace
Namespace Global.sviudes.blogspot.com
    Public Class PassStoreKS
        Implements es.mityc.javasign.pkstore.IPassStoreKS
        Public Sub New(ByVal pass As String)
        End Sub
    End Class
End Namespace
Namespace Global.es.mityc.javasign.trust
    Public Class TrustFactory
        Public Shared instance As TrustFactory
        Public Shared truster As PropsTruster
        Public Shared Function newInstance() As TrustFactory
            Return New TrustFactory
        End Function
    End Class
    Public Class PropsTruster
        Public Shared Function getInstance() As PropsTruster
            Return New PropsTruster
        End Function
    End Class
End Namespace
Namespace Global.es.mityc.javasign.xml.xades.policy
    Public Class PoliciesManager
        Public Shared POLICY_SIGN As Object
        Public Shared POLICY_VALIDATION As Object
    End Class
End Namespace
Namespace Global.es.mityc.javasign.xml.xades.policy.facturae
    Public Class Facturae31Manager
    End Class
End Namespace
Namespace Global.es.mityc.javasign.xml.refs
    Public MustInherit Class AbstractObjectToSign
    End Class
    Public Class AllXMLToSign
        Inherits AbstractObjectToSign
    End Class
    Public Class ObjectToSign
        Public Sub New(ByVal obj As AbstractObjectToSign, ByVal desc As String, ByVal id As Object, ByVal mime As String, ByVal enc As Object)
        End Sub
    End Class
End Namespace
Namespace Global.es.mityc.firmaJava.libreria.xades
    Public Enum EnumFormatoFirma
        XAdES_BES
    End Enum
    Public Enum XAdESSchemas
        XAdES_132
    End Enum
    Public Class DataToSign
        Public Sub setXadesFormat(ByVal f As EnumFormatoFirma)
        End Sub
        Public Sub setEsquema(ByVal e As XAdESSchemas)
        End Sub
        Public Sub setPolicyKey(ByVal k As String)
        End Sub
        Public Sub setAddPolicy(ByVal b As Boolean)
        End Sub
        Public Sub setXMLEncoding(ByVal enc As String)
        End Sub
        Public Sub setEnveloped(ByVal b As Boolean)
        End Sub
        Public Sub addObject(ByVal o As es.mityc.javasign.xml.refs.ObjectToSign)
        End Sub
        Public Sub setDocument(ByVal d As org.w3c.dom.Document)
        End Sub
    End Class
    Public Class FirmaXML
        Public Function signFile(ByVal cert As java.security.cert.X509Certificate, ByVal data As DataToSign, ByVal key As java.security.PrivateKey, ByVal prov As java.security.Provider) As Object()
            Return Nothing
        End Function
    End Class
End Namespace
Namespace Global.es.mityc.firmaJava.libreria.utilidades
    Public Class UtilidadTratarNodo
        Public Shared Sub saveDocumentToOutputStream(ByVal d As org.w3c.dom.Document, ByVal s As java.io.OutputStream, ByVal preamble As Boolean)
        End Sub
    End Class
End Namespace

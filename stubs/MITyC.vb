' Stand-in for the MITyC signing libraries (es.mityc.javasign, es.mityc.firmaJava) and for
' sviudes.blogspot.com.PassStoreKS, which cannot be had here. Only the members that
' modFraJavaFacturae.vb and FirmarFacturaeXML (frmFraEmiFras.vb) call. The signature itself is made by
' System.Security.Cryptography.Xml: an enveloped XAdES-BES (XAdES 1.3.2) signature over the whole
' document, with the signed properties that DataToSign names.
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml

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
    ' The certificates of a key store that can sign: those that come with their private key.
    Public Class KSStore
        Implements es.mityc.javasign.pkstore.IPKStoreManager
        Private ReadOnly almacen As java.security.KeyStore
        Public Sub New(ByVal ks As java.security.KeyStore, ByVal pass As es.mityc.javasign.pkstore.IPassStoreKS)
            almacen = ks
        End Sub
        Public Function getSignCertificates() As java.util.List Implements es.mityc.javasign.pkstore.IPKStoreManager.getSignCertificates
            Dim lista As New java.util.ArrayList
            For Each c As X509Certificate2 In almacen.Certificados
                If c.HasPrivateKey Then lista.Elementos.Add(New java.security.cert.X509Certificate(c))
            Next
            Return lista
        End Function
        Public Function getPrivateKey(ByVal cert As java.security.cert.X509Certificate) As java.security.PrivateKey Implements es.mityc.javasign.pkstore.IPKStoreManager.getPrivateKey
            ' Only an RSA key is carried here: for a certificate with another key type
            ' GetRSAPrivateKey gives Nothing, so the wrapper holds Nothing. A Java key store hands
            ' back the private key whatever its algorithm.
            Return New java.security.ClavePrivada(cert.Certificado.GetRSAPrivateKey())
        End Function
        Public Function getProvider(ByVal cert As java.security.cert.X509Certificate) As java.security.Provider Implements es.mityc.javasign.pkstore.IPKStoreManager.getProvider
            ' The provider is an empty object, and signFile never reads its prov argument, so no
            ' provider takes part in signing.
            Return New java.security.Provider
        End Function
    End Class
End Namespace

Namespace Global.sviudes.blogspot.com
    ' The key store password is the one already given to KeyStore.load.
    Public Class PassStoreKS
        Implements es.mityc.javasign.pkstore.IPassStoreKS
        Public Sub New(ByVal pass As String)
        End Sub
    End Class
End Namespace

Namespace Global.es.mityc.javasign.trust
    ' Trust settings only matter when validating signatures, which the program never does.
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
    ' The Facturae signature policy v3.1 (key "facturae31"): its identifier, description and the
    ' SHA-1 hash of the policy document.
    Public Class Facturae31Manager
        Friend Const Clave As String = "facturae31"
        Friend Const Identificador As String = "http://www.facturae.es/politica_de_firma_formato_facturae/politica_de_firma_formato_facturae_v3_1.pdf"
        Friend Const Descripcion As String = "Política de Firma FacturaE v3.1"
        Friend Const Huella As String = "Ohixl6upD6av8N7pEvDABhEL6hM="
    End Class
End Namespace

Namespace Global.es.mityc.javasign.xml.refs
    Public MustInherit Class AbstractObjectToSign
    End Class
    ' The whole document (reference URI "").
    Public Class AllXMLToSign
        Inherits AbstractObjectToSign
    End Class
    Public Class ObjectToSign
        Friend ReadOnly Objeto As AbstractObjectToSign
        Friend ReadOnly Descripcion As String
        Friend ReadOnly TipoMime As String
        ''' <summary>
        ''' Only obj, desc and mime are kept; the id and enc arguments are dropped, so they never
        ''' reach the signature.
        ''' </summary>
        Public Sub New(ByVal obj As AbstractObjectToSign, ByVal desc As String, ByVal id As Object, ByVal mime As String, ByVal enc As Object)
            Objeto = obj
            Descripcion = desc
            TipoMime = mime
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
        Friend PolicyKey As String
        Friend AddPolicy As Boolean
        Friend Objetos As New Global.System.Collections.Generic.List(Of es.mityc.javasign.xml.refs.ObjectToSign)
        Friend Documento As org.w3c.dom.Document
        ' XAdES-BES, XAdES 1.3.2, UTF-8 and enveloped are the only settings there are.
        Public Sub setXadesFormat(ByVal f As EnumFormatoFirma)
        End Sub
        Public Sub setEsquema(ByVal e As XAdESSchemas)
        End Sub
        Public Sub setPolicyKey(ByVal k As String)
            PolicyKey = k
        End Sub
        Public Sub setAddPolicy(ByVal b As Boolean)
            AddPolicy = b
        End Sub
        Public Sub setXMLEncoding(ByVal enc As String)
        End Sub
        Public Sub setEnveloped(ByVal b As Boolean)
        End Sub
        Public Sub addObject(ByVal o As es.mityc.javasign.xml.refs.ObjectToSign)
            Objetos.Add(o)
        End Sub
        Public Sub setDocument(ByVal d As org.w3c.dom.Document)
            Documento = d
        End Sub
    End Class

    Public Class FirmaXML
        Private Const XAdES As String = "http://uri.etsi.org/01903/v1.3.2#"

        ' Signs data's document in place and returns {signed document, OCSP responses (none for
        ' XAdES-BES), Id of the signature}.
        Public Function signFile(ByVal cert As java.security.cert.X509Certificate, ByVal data As DataToSign, ByVal key As java.security.PrivateKey, ByVal prov As java.security.Provider) As Object()
            Dim doc = data.Documento.Xml
            Dim certificado = cert.Certificado
            Dim id = "Signature" & New Random().Next(100000, 999999)
            Dim firma As New FirmaEnContexto(doc)
            firma.SigningKey = CType(key, java.security.ClavePrivada).Clave
            firma.Signature.Id = id
            firma.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA256Url

            ' The objects to sign: the whole document, without this signature.
            Dim n = 0
            For Each o In data.Objetos
                n += 1
                ' Each ObjectToSign becomes the same reference to the whole document with the
                ' enveloped transform, whatever its Objeto is, because AllXMLToSign is the only
                ' kind this stub has. Two objects would give two identical references, Ref1 and
                ' Ref2.
                Dim r As New Reference("") With {.Id = id & "-Ref" & n, .DigestMethod = SignedXml.XmlDsigSHA256Url}
                r.AddTransform(New XmlDsigEnvelopedSignatureTransform())
                firma.AddReference(r)
            Next

            firma.KeyInfo = New KeyInfo With {.Id = id & "-KeyInfo"}
            firma.KeyInfo.AddClause(New KeyInfoX509Data(certificado))
            firma.KeyInfo.AddClause(New RSAKeyValue(certificado.GetRSAPublicKey()))
            firma.AddReference(New Reference("#" & id & "-KeyInfo") With {.DigestMethod = SignedXml.XmlDsigSHA256Url})

            ' <xades:QualifyingProperties> in a ds:Object, and the reference to its SignedProperties.
            Dim x As New Global.System.Xml.XmlDocument
            Dim calificadas = Elemento(x, x, "QualifyingProperties")
            calificadas.SetAttribute("Target", "#" & id)
            Dim firmadas = Elemento(x, calificadas, "SignedProperties")
            firmadas.SetAttribute("Id", id & "-SignedProperties")
            Dim deFirma = Elemento(x, firmadas, "SignedSignatureProperties")
            Elemento(x, deFirma, "SigningTime").InnerText = Global.System.Xml.XmlConvert.ToString(Now, Global.System.Xml.XmlDateTimeSerializationMode.Local)
            Dim delCertificado = Elemento(x, Elemento(x, deFirma, "SigningCertificate"), "Cert")
            Huella(x, Elemento(x, delCertificado, "CertDigest"), SignedXml.XmlDsigSHA256Url, Convert.ToBase64String(SHA256.Create().ComputeHash(certificado.RawData)))
            Dim emisor = Elemento(x, delCertificado, "IssuerSerial")
            ElementoDs(x, emisor, "X509IssuerName").InnerText = certificado.IssuerName.Name
            ElementoDs(x, emisor, "X509SerialNumber").InnerText = Global.System.Numerics.BigInteger.Parse("0" & certificado.SerialNumber, Global.System.Globalization.NumberStyles.HexNumber).ToString()
            ' Only the key "facturae31" is known to this stub. Any other policy key, or AddPolicy
            ' left False, silently gives a signature with no SignaturePolicyIdentifier rather than
            ' an error.
            If data.AddPolicy AndAlso data.PolicyKey = es.mityc.javasign.xml.xades.policy.facturae.Facturae31Manager.Clave Then
                Dim politica = Elemento(x, Elemento(x, deFirma, "SignaturePolicyIdentifier"), "SignaturePolicyId")
                Dim idPolitica = Elemento(x, politica, "SigPolicyId")
                Elemento(x, idPolitica, "Identifier").InnerText = es.mityc.javasign.xml.xades.policy.facturae.Facturae31Manager.Identificador
                Elemento(x, idPolitica, "Description").InnerText = es.mityc.javasign.xml.xades.policy.facturae.Facturae31Manager.Descripcion
                Huella(x, Elemento(x, politica, "SigPolicyHash"), SignedXml.XmlDsigSHA1Url, es.mityc.javasign.xml.xades.policy.facturae.Facturae31Manager.Huella)
            End If
            Dim deDatos = Elemento(x, firmadas, "SignedDataObjectProperties")
            n = 0
            For Each o In data.Objetos
                n += 1
                Dim formato = Elemento(x, deDatos, "DataObjectFormat")
                formato.SetAttribute("ObjectReference", "#" & id & "-Ref" & n)
                Elemento(x, formato, "Description").InnerText = o.Descripcion
                Elemento(x, formato, "MimeType").InnerText = o.TipoMime
            Next
            Dim objeto As New Global.System.Security.Cryptography.Xml.DataObject With {.Data = x.ChildNodes}
            firma.AddObject(objeto)
            firma.AddReference(New Reference("#" & id & "-SignedProperties") With {.Type = "http://uri.etsi.org/01903#SignedProperties", .DigestMethod = SignedXml.XmlDsigSHA256Url})

            ' The KeyInfo and the object are signed where they will end up: inside the signature,
            ' at the end of the document element.
            Dim contexto = CType(doc.Clone(), Global.System.Xml.XmlDocument)
            Dim sitio = contexto.CreateElement("Signature", SignedXml.XmlDsigNamespaceUrl)
            sitio.AppendChild(contexto.ImportNode(firma.KeyInfo.GetXml(), True))
            sitio.AppendChild(contexto.ImportNode(objeto.GetXml(), True))
            contexto.DocumentElement.AppendChild(sitio)
            firma.Contexto = contexto

            firma.ComputeSignature()
            doc.DocumentElement.AppendChild(doc.ImportNode(firma.GetXml(), True))
            Return New Object() {data.Documento, Nothing, id}
        End Function

        Private Shared Function Elemento(ByVal x As Global.System.Xml.XmlDocument, ByVal padre As Global.System.Xml.XmlNode, ByVal nombre As String) As Global.System.Xml.XmlElement
            Return CType(padre.AppendChild(x.CreateElement("xades", nombre, XAdES)), Global.System.Xml.XmlElement)
        End Function

        Private Shared Function ElementoDs(ByVal x As Global.System.Xml.XmlDocument, ByVal padre As Global.System.Xml.XmlNode, ByVal nombre As String) As Global.System.Xml.XmlElement
            Return CType(padre.AppendChild(x.CreateElement(nombre, SignedXml.XmlDsigNamespaceUrl)), Global.System.Xml.XmlElement)
        End Function

        ' <ds:DigestMethod Algorithm="..."/><ds:DigestValue>...</ds:DigestValue>
        Private Shared Sub Huella(ByVal x As Global.System.Xml.XmlDocument, ByVal padre As Global.System.Xml.XmlNode, ByVal algoritmo As String, ByVal valor As String)
            ElementoDs(x, padre, "DigestMethod").SetAttribute("Algorithm", algoritmo)
            ElementoDs(x, padre, "DigestValue").InnerText = valor
        End Sub
    End Class

    ' SignedXml finds the elements referenced by Id in the document being signed, and in
    ' Contexto those that are not in it yet, with the namespaces in scope where they will be.
    Friend Class FirmaEnContexto
        Inherits SignedXml
        Friend Contexto As Global.System.Xml.XmlDocument
        Friend Sub New(ByVal doc As Global.System.Xml.XmlDocument)
            MyBase.New(doc)
        End Sub
        Public Overrides Function GetIdElement(ByVal document As Global.System.Xml.XmlDocument, ByVal idValue As String) As Global.System.Xml.XmlElement
            Dim e = MyBase.GetIdElement(document, idValue)
            If e Is Nothing AndAlso Contexto IsNot Nothing Then e = MyBase.GetIdElement(Contexto, idValue)
            Return e
        End Function
    End Class
End Namespace

Namespace Global.es.mityc.firmaJava.libreria.utilidades
    Public Class UtilidadTratarNodo
        ' Writes the document as UTF-8 (no byte order mark), with its XML declaration when
        ' addPreamble is True, and its white space as it is.
        Public Shared Sub saveDocumentToOutputStream(ByVal d As org.w3c.dom.Document, ByVal s As java.io.OutputStream, ByVal addPreamble As Boolean)
            Dim ajustes As New Global.System.Xml.XmlWriterSettings With {.Encoding = New Global.System.Text.UTF8Encoding(False), .OmitXmlDeclaration = Not addPreamble}
            Using w = Global.System.Xml.XmlWriter.Create(s.Flujo, ajustes)
                w.WriteStartDocument()
                For Each nodo As Global.System.Xml.XmlNode In d.Xml.ChildNodes
                    If nodo.NodeType <> Global.System.Xml.XmlNodeType.XmlDeclaration Then nodo.WriteTo(w)
                Next
            End Using
        End Sub
    End Class
End Namespace

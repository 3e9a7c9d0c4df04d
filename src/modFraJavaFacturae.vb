' Parses an XML file into a namespace-aware DOM document and obtains a signing certificate with
' its private key and key provider, all as Java objects for a Java signing library. The three
' LoadCertificate overloads follow one path: fill a PKCS12 KeyStore, wrap it in a KSStore, ask it
' for signing certificates, and accept one only when exactly one is found. The first overload
' reads a PKCS12 file with the caller's password. The other two start from a .NET X509Certificate,
' export it to PFX bytes and reload those bytes into the Java KeyStore. Each overload clears its
' ByRef outputs first, so a caller that gets no certificate back also finds the key and provider
' cleared.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data.OleDb
Imports System.io
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports es.mityc.firmaJava

Module modFraJavaFacturae
    ''' <summary>
    ''' Namespace awareness is switched on so the DOM keeps element and attribute namespace URIs. A
    ''' parser without it reports them as null.
    ''' </summary>
    Function LoadXML(ByVal path As String) As org.w3c.dom.Document
        Dim documentBuilderFactory As javax.xml.parsers.DocumentBuilderFactory
        Dim documentBuilder As javax.xml.parsers.DocumentBuilder
        Dim doc As org.w3c.dom.Document

        documentBuilderFactory = javax.xml.parsers.DocumentBuilderFactory.newInstance()
        documentBuilderFactory.setNamespaceAware(True)
        documentBuilder = documentBuilderFactory.newDocumentBuilder()
        doc = documentBuilder.parse(New java.io.BufferedInputStream(New java.io.FileInputStream(path)))
        Return doc
    End Function
    ''' <summary>
    ''' Any exception is caught and turned into a Nothing result, for example from a missing file or
    ''' a wrong password. A failure before a certificate is chosen therefore leaves all three
    ''' outputs Nothing.
    ''' </summary>
    Function LoadCertificate(ByVal path As String, ByVal password As String, ByRef privateKey As java.security.PrivateKey, _
                                ByRef provider As java.security.Provider) As java.security.cert.X509Certificate
        Dim certificate As java.security.cert.X509Certificate
        Dim keyStore As java.security.KeyStore
        Dim ksStore As es.mityc.javasign.pkstore.IPKStoreManager
        Dim listCertificates As java.util.List
        Dim passwdChars() As Char

        certificate = Nothing
        provider = Nothing
        privateKey = Nothing
        Try
            passwdChars = password.ToCharArray()
            keyStore = java.security.KeyStore.getInstance("PKCS12")
            keyStore.load(New java.io.BufferedInputStream(New java.io.FileInputStream(path)), passwdChars)
            ' The password is used twice: as characters to open the keystore, and again wrapped
            ' for KSStore so it can unlock the private key.
            ksStore = New es.mityc.javasign.pkstore.keystore.KSStore(keyStore, New sviudes.blogspot.com.PassStoreKS(password))
            listCertificates = ksStore.getSignCertificates()
            ' Zero or several signing certificates both give Nothing. A file holding two signing
            ' certificates yields Nothing rather than either one.
            If listCertificates.size() = 1 Then
                certificate = CType(listCertificates.get(0), java.security.cert.X509Certificate)
                privateKey = ksStore.getPrivateKey(certificate)
                provider = ksStore.getProvider(certificate)
            End If
            LoadCertificate = certificate
        Catch ex As Exception
            LoadCertificate = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Takes its certificate from certificados() and returns Nothing at once when that gives
    ''' Nothing. This overload has no handler, so export or load errors reach the caller.
    ''' </summary>
    Function LoadCertificate(ByRef privateKey As java.security.PrivateKey, _
                                ByRef provider As java.security.Provider) As java.security.cert.X509Certificate
        Dim certificate As java.security.cert.X509Certificate
        Dim keyStore As java.security.KeyStore
        Dim ksStore As es.mityc.javasign.pkstore.IPKStoreManager
        Dim listCertificates As java.util.List
        Dim cert As X509Certificate

        certificate = Nothing
        provider = Nothing
        privateKey = Nothing
        keyStore = java.security.KeyStore.getInstance("PKCS12")
        cert = certificados()
        If cert Is Nothing Then
            Return Nothing
        End If
        ' The export password must equal the one passed to keyStore.load and to PassStoreKS. If
        ' the three differ, loading or key retrieval fails.
        Dim b() As Byte = cert.Export(X509ContentType.Pfx, "1234")
        keyStore.load(New java.io.ByteArrayInputStream(b), "1234".ToCharArray())
        ksStore = New es.mityc.javasign.pkstore.keystore.KSStore(keyStore, New sviudes.blogspot.com.PassStoreKS("1234"))
        listCertificates = ksStore.getSignCertificates()
        If listCertificates.size() = 1 Then
            certificate = CType(listCertificates.get(0), java.security.cert.X509Certificate)
            privateKey = ksStore.getPrivateKey(certificate)
            provider = ksStore.getProvider(certificate)
        End If
        LoadCertificate = certificate
    End Function
    ''' <summary>
    ''' Works like the overload above, except the certificate comes from
    ''' CertificadoSys.CertificadoSys. Errors are not caught here either.
    ''' </summary>
    Function LoadCertificate(ByVal strM As String, ByRef privateKey As java.security.PrivateKey, _
                                ByRef provider As java.security.Provider) As java.security.cert.X509Certificate
        Dim certificate As java.security.cert.X509Certificate
        Dim keyStore As java.security.KeyStore
        Dim ksStore As es.mityc.javasign.pkstore.IPKStoreManager
        Dim listCertificates As java.util.List
        Dim cert As X509Certificate

        certificate = Nothing
        provider = Nothing
        privateKey = Nothing
        keyStore = java.security.KeyStore.getInstance("PKCS12")

        If CertificadoSys.CertificadoSys Is Nothing Then
            Return Nothing
        End If
        cert = CertificadoSys.CertificadoSys
        If (cert Is Nothing) Then
            Return Nothing
        End If

        Dim b() As Byte = cert.Export(X509ContentType.Pfx, "1234")
        keyStore.load(New java.io.ByteArrayInputStream(b), "1234".ToCharArray())
        ksStore = New es.mityc.javasign.pkstore.keystore.KSStore(keyStore, New sviudes.blogspot.com.PassStoreKS("1234"))
        listCertificates = ksStore.getSignCertificates()
        ' The same exactly-one rule applies: an exported PFX with no usable signing certificate
        ' leaves all outputs Nothing.
        If listCertificates.size() = 1 Then
            certificate = CType(listCertificates.get(0), java.security.cert.X509Certificate)
            privateKey = ksStore.getPrivateKey(certificate)
            provider = ksStore.getProvider(certificate)
        End If
        LoadCertificate = certificate
    End Function
End Module

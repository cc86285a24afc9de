' Stand-in for the XTX signer component (CLXTXSIGNERLib): the types that DssEtaxSigner uses.
' Not the component's own code. Certificates come from PKCS#12 files; the IC-card reader is
' stood in for by a folder ICCard beside the exe holding "<CSP name>.p12" with an empty password.
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml

Namespace CLXTXSIGNERLib

    Public Class CLCCertificateInfo
        Public Property Subject As String
        Public Property Issuer As String
        ''' <summary>有効期間の開始（UTC）</summary>
        Public Property NotBefore As Date
        ''' <summary>有効期間の終了（UTC）</summary>
        Public Property NotAfter As Date
    End Class

    Public Class CLCXtxSigner
        Private Const DsigNs As String = "http://www.w3.org/2000/09/xmldsig#"
        Private m_Cert As X509Certificate2

        ''' <summary>Opens a PKCS#12 file with its password and keeps it for signing.</summary>
        Public Function SetCertificate(ByVal path As String, ByVal password As String) As CLCCertificateInfo
            If Not File.Exists(path) Then Throw New FileNotFoundException("証明書ファイルが見つかりません。(" & path & ")", path)
            Dim cert As X509Certificate2
            Try
                cert = New X509Certificate2(File.ReadAllBytes(path), password)
            Catch ex As CryptographicException
                Throw New CryptographicException("証明書ファイルを開けません。パスワードが正しくないか、PKCS#12形式ではありません。", ex)
            End Try
            If Not cert.HasPrivateKey OrElse Not TypeOf cert.PrivateKey Is RSA Then
                Throw New CryptographicException("証明書ファイルに署名用のRSA秘密鍵がありません。")
            End If
            m_Cert = cert
            Return New CLCCertificateInfo With {.Subject = cert.Subject, .Issuer = cert.Issuer,
                .NotBefore = cert.NotBefore.ToUniversalTime(), .NotAfter = cert.NotAfter.ToUniversalTime()}
        End Function

        ''' <summary>Reads the card in the reader stand-in for the given CSP.</summary>
        Public Function SetCertificateICCard(ByVal cspName As String) As CLCCertificateInfo
            Dim card As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ICCard", cspName & ".p12")
            If Not File.Exists(card) Then Throw New IOException("ICカードが挿入されていません。(" & cspName & ")")
            Return SetCertificate(card, "")
        End Function

        ''' <summary>
        ''' Appends one dsig:Signature (RSA-SHA256) over the procedure element as the last child of
        ''' DATA; the signing user ID goes into KeyInfo as KeyName.
        ''' </summary>
        Public Sub SignToReport(ByVal inputPath As String, ByVal outputPath As String, Optional ByVal reserved As Object = Nothing, Optional ByVal userId As String = "")
            If m_Cert Is Nothing Then Throw New InvalidOperationException("署名に使う証明書が指定されていません。")
            Dim doc As New XmlDocument With {.PreserveWhitespace = True, .XmlResolver = Nothing}
            doc.Load(inputPath)
            Dim proc As XmlElement = doc.DocumentElement.ChildNodes.OfType(Of XmlElement)().FirstOrDefault()
            If doc.DocumentElement.Name <> "DATA" OrElse proc Is Nothing OrElse proc.GetAttribute("id") = "" Then
                Throw New XmlException("申告データ(XTX)の形式が正しくありません。")
            End If
            Dim key As RSA = CType(m_Cert.PrivateKey, RSA)
            Dim sx As New SignedXml(doc) With {.SigningKey = key}
            sx.SignedInfo.SignatureMethod = "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256"
            sx.AddReference(New Reference("#" & proc.GetAttribute("id")) With {.DigestMethod = "http://www.w3.org/2001/04/xmlenc#sha256"})
            sx.KeyInfo.AddClause(New KeyInfoName(userId))
            sx.KeyInfo.AddClause(New KeyInfoX509Data(m_Cert))
            sx.ComputeSignature()
            ' SignedXml writes no prefix: rebuild the element as dsig:, then sign its SignedInfo anew.
            Dim sig As XmlElement = CType(doc.DocumentElement.AppendChild(WithPrefix(doc, sx.GetXml())), XmlElement)
            sig.SetAttribute("xmlns:dsig", DsigNs)
            Dim si As New XmlDocument With {.PreserveWhitespace = True}
            si.LoadXml(sig("SignedInfo", DsigNs).OuterXml)
            Dim n As XmlNode = sig
            While TypeOf n Is XmlElement
                For Each a As XmlAttribute In n.Attributes
                    If (a.Name = "xmlns" OrElse a.Prefix = "xmlns") AndAlso Not si.DocumentElement.HasAttribute(a.Name) Then si.DocumentElement.SetAttribute(a.Name, a.Value)
                Next
                n = n.ParentNode
            End While
            Dim c14n As New XmlDsigC14NTransform()
            c14n.LoadInput(si)
            Dim hash As Byte() = SHA256.Create().ComputeHash(CType(c14n.GetOutput(GetType(Stream)), Stream))
            sig("SignatureValue", DsigNs).InnerText = Convert.ToBase64String(key.SignHash(hash, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))
            doc.Save(outputPath)
        End Sub

        Private Shared Function WithPrefix(ByVal doc As XmlDocument, ByVal node As XmlNode) As XmlNode
            If Not TypeOf node Is XmlElement Then Return doc.ImportNode(node, True)
            Dim el As XmlElement = doc.CreateElement("dsig", node.LocalName, node.NamespaceURI)
            For Each a As XmlAttribute In node.Attributes
                If a.Name <> "xmlns" Then el.SetAttribute(a.Name, a.Value)
            Next
            For Each c As XmlNode In node.ChildNodes
                el.AppendChild(WithPrefix(doc, c))
            Next
            Return el
        End Function
    End Class

    Public Class CLCXtxSignerClass
        Inherits CLCXtxSigner
    End Class

End Namespace

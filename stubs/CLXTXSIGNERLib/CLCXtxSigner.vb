' Stand-in for the XTX signer component (CLXTXSIGNERLib): the types that DssEtaxSigner uses.
' Not the component's own code.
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
        Public Function SetCertificate(ByVal path As String, ByVal password As String) As CLCCertificateInfo
            Throw New NotImplementedException()
        End Function
        Public Function SetCertificateICCard(ByVal cspName As String) As CLCCertificateInfo
            Throw New NotImplementedException()
        End Function
        Public Sub SignToReport(ByVal inputPath As String, ByVal outputPath As String, Optional ByVal reserved As Object = Nothing, Optional ByVal userId As String = "")
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class CLCXtxSignerClass
        Inherits CLCXtxSigner
    End Class

End Namespace

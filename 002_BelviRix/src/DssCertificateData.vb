Imports CLXTXSIGNERLib

''' <summary>
''' 証明書情報格納クラス
''' </summary>
Public Class DssCertificateData

    ''' <summary>発行先</summary>
    Public ReadOnly Property Subject As String
    ''' <summary>発行元</summary>
    Public ReadOnly Property Issuer As String
    ''' <summary>有効期間の開始（ローカル時刻）</summary>
    Public ReadOnly Property NotBeforeLoc As Date
    ''' <summary>有効期間の終了（ローカル時刻）</summary>
    Public ReadOnly Property NotAfterLoc As Date

    ''' <summary>
    ''' The four values are copied once when the object is built and the properties are read-only,
    ''' so a different certificate needs a new instance.
    ''' </summary>
    Public Sub New(ByVal certInfo As CLCCertificateInfo)
        Subject = certInfo.Subject
        Issuer = certInfo.Issuer
        ' Both bounds go through ToLocalTime, so callers show and compare them in the machine's
        ' time zone.
        NotBeforeLoc = certInfo.NotBefore.ToLocalTime()
        NotAfterLoc = certInfo.NotAfter.ToLocalTime()
    End Sub

End Class

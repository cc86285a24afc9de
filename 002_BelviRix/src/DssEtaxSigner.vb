' Loads a signing certificate through the CLXTXSIGNERLib COM signer, either from a
' password-protected file or from an IC card, and then attaches an electronic signature to an XML
' application file. GetCspInfoList reads a comma-separated list of certificate types, and each
' entry's TypeSetInfo is what GetICCardCertInfo passes to the card reader. Each certificate load
' releases any earlier COM signer, creates a new one, and keeps it in fields together with its
' certificate and a DssCertificateData. SignToReport uses whichever signer was loaded last, so a
' load must come first, and SignerDispose releases the COM object at the end.
Imports System.IO
Imports CLXTXSIGNERLib

''' <summary>
''' 電子申請データ署名に関するクラス
''' </summary>
''' <remarks></remarks>
Public Class DssEtaxSigner
#Region "PrivateParameter"
    ''' <summary>
    ''' 申請手続一覧情報へのアクセス
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure CertTypeInfo
        Public TypeName As String
        Public TypeSetInfo As String
    End Structure

    ''' <summary>
    ''' 申請手続一覧情報の配列
    ''' </summary>
    ''' <remarks></remarks>
    Private m_CertTypeList() As CertTypeInfo = New CertTypeInfo(-1) {}

    ''' <summary>
    ''' 電子証明書情報クラスのインスタンス
    ''' </summary>
    ''' <remarks></remarks>
    Private m_CertData As DssCertificateData

    ''' <summary>
    ''' CLSXTXSIGNERの証明書インタフェース
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ObjCert As CLCCertificateInfo

    ''' <summary>
    ''' CLXTXSIGNERの署名インタフェース
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ObjSigner As CLCXtxSigner

#End Region

#Region "Public"

    ''' <summary>
    ''' SigTypeList.iniファイルに記載されている申請手続種別の一覧を取得する
    ''' </summary>
    ''' <param name="CspInfoFile">申請手続種別が記載されているiniファイル(フルパス)</param>
    ''' <returns>手続名 ※取得した手続情報の総数</returns>
    ''' <remarks></remarks>
    Public Function GetCspInfoList(ByVal cspInfoFile As String) As CertTypeInfo()

        'ファイルの指定がない場合終了
        If Not File.Exists(CspInfoFile) Then Return Nothing

        'CspInfo.iniファイルを開く
        ' Returns Nothing, not an empty array, when the file is absent, so callers must test for
        ' Nothing.
        Dim sData As String
        ' The list is read anew on each call.
        m_CertTypeList = New CertTypeInfo(-1) {}
        ' Reads with code page 932 (Shift_JIS); Using closes the reader even if a read throws.
        Using oSR As New System.IO.StreamReader(CspInfoFile, System.Text.Encoding.GetEncoding(932))
            Do
                sData = oSR.ReadLine
                If sData Is Nothing Then Exit Do
                If Trim(sData) = "" Then Continue Do
                ' Fields are split on commas without trimming, e.g. "A,B" gives TypeName "A" and
                ' TypeSetInfo "B"; a line with no comma is skipped and fields past the second are
                ' ignored.
                Dim sElement As String() = Split(sData, ",")
                If sElement.Length >= 2 Then
                    'データを一件取得
                    ReDim Preserve m_CertTypeList(m_CertTypeList.Length)
                    ' ReDim Preserve has just grown the array by one, so the new entry sits at
                    ' Length - 1.
                    m_CertTypeList(m_CertTypeList.Length - 1).TypeName = sElement(0)
                    m_CertTypeList(m_CertTypeList.Length - 1).TypeSetInfo = sElement(1)
                End If
            Loop
        End Using
        ' Returns the field itself, so the caller shares that array.
        Return m_CertTypeList
    End Function

    ''' <summary>
    ''' 選択したファイルのファイル情報を取得する
    ''' </summary>
    ''' <param name="CertFilePath">証明得情報ファイルパス</param>
    ''' <param name="CertFilePassword">証明書情報ファイルに設定されているパスワード</param>
    ''' <returns>選択したファイルより取得した電子証明書情報</returns>
    ''' <remarks>証明書ファイルでの受取を行う際に呼ばれる事を想定している</remarks>
    Public Function GetCertFileInfo(ByVal CertFilePath As String, ByVal CertFilePassword As String) As DssCertificateData
        Try

            ' Releases the COM object from any earlier load before replacing it, so only the
            ' newest signer stays live.
            If Not m_ObjSigner Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_ObjSigner) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ObjSigner)
                m_ObjSigner = Nothing
            End If
            m_ObjSigner = New CLXTXSIGNERLib.CLCXtxSignerClass
            ' Any error raised by SetCertificate is rethrown to the caller, and the fields keep
            ' the new signer but no new certificate.
            m_ObjCert = m_ObjSigner.SetCertificate(CertFilePath, CertFilePassword)
            m_CertData = New DssCertificateData(m_ObjCert)
            Return m_CertData
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' ICカードのファイル情報を取得する
    ''' </summary>
    ''' <param name="CertType">ICカード種別(証明書互換/eLTAX)</param>
    ''' <returns>ICカードより取得したファイル情報</returns>
    ''' <remarks>ICカードをセットして証明書情報を取得する場合に呼ばれる事を想定している</remarks>
    Public Function GetICCardCertInfo(ByVal CertType As CertTypeInfo) As DssCertificateData
        'ICカードを読み込み・・・一回でエラー抜けせず、３回目で抜けさせる
        Try

            If Not m_ObjSigner Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(m_ObjSigner) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ObjSigner)
                m_ObjSigner = Nothing
            End If
            m_ObjSigner = New CLXTXSIGNERLib.CLCXtxSignerClass

            ' Up to three attempts, one second apart: two failures then success returns after
            ' about two seconds; a third failure rethrows that attempt's exception.
            Dim failureCount As Integer = 0
            Do
                Try

                    m_ObjCert = m_ObjSigner.SetCertificateICCard(CertType.TypeSetInfo)

                    Exit Do
                Catch ex As Exception

                    failureCount += 1
                    If failureCount >= 3 Then
                        Throw ex
                    End If
                    System.Threading.Thread.Sleep(1000)
                End Try
            Loop

            m_CertData = New DssCertificateData(m_ObjCert)
            Return m_CertData
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 電子署名の添付を行う
    ''' </summary>
    ''' <param name="xmlPath">署名対象データファイルパス</param>
    ''' <param name="nozeidhaID">利用者識別番号</param>
    ''' <remarks></remarks>
    Public Sub SignToReport(ByVal xmlPath As String, ByVal nozeidhaID As String)
        Try
            ' Passes xmlPath as both source and destination, so the signed file overwrites the
            ' input. Needs a prior certificate load, because m_ObjSigner is only created there.
            m_ObjSigner.SignToReport(xmlPath, xmlPath, , nozeidhaID)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 署名処理の後処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SignerDispose()

        ' The field keeps its reference after release, so all signing must be finished first; a
        ' later load creates a fresh signer.
        If Not m_ObjSigner Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(m_ObjSigner) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ObjSigner)

    End Sub

#End Region

End Class

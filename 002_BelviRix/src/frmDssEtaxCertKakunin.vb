' A confirmation dialog that shows a certificate's subject, issuer and validity period, then signs
' a report file when the user presses OK. The caller sets CertificateData and SignatureCert before
' showing it. certData comes from the main form and supplies the file path and signing user. The
' dialog reports its outcome through DialogResult: OK means signing succeeded, Retry means the
' user chose to go back, and Cancel covers both cancelling and a failed signing.
Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' 電子証明書確認画面
''' </summary>
Public Class frmDssEtaxCertKakunin

    ''' <summary>
    ''' Read once when the instance is created, before the constructor body runs, so later changes
    ''' to the main form's certData are not seen here.
    ''' </summary>
    Public certData As DssXTXCertData = AppMain.MainForm.certData

#Region " 変数定義 "
    ''' <summary>証明書データ</summary>
    ''' <remarks>証明書データ</remarks>
    Private m_CertificateData As DssCertificateData
#End Region

#Region " フォームコンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
#End Region

#Region " 証明書データプロパティ "
    ''' <summary>
    ''' 証明書データを取得（設定）します。
    ''' </summary>
    ''' <value>証明書データ</value>
    ''' <returns>証明書データ</returns>
    Public Property CertificateData() As DssCertificateData
        Get
            Return Me.m_CertificateData
        End Get
        Set(ByVal Value As DssCertificateData)
            Me.m_CertificateData = Value
        End Set
    End Property
#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' 署名処理オブジェクトプロパティ
    ''' </summary>
    Public Property SignatureCert() As DssEtaxSigner
        Get
            Return Me.m_SignatureCert

        End Get
        Set(ByVal value As DssEtaxSigner)
            ' Must be set before OK is pressed; otherwise the call in SignatureExec throws, and
            ' the error is shown as ID_015.
            Me.m_SignatureCert = value
        End Set
    End Property

#End Region
#Region "変数定義"
    ''' <summary>署名オブジェクト</summary>
    Private m_SignatureCert As DssEtaxSigner

    'Temp File作成用API
    Private Declare Function GetTempFileName Lib "kernel32" Alias _
                           "GetTempFileNameA" _
                            (ByVal lpszPath As String, _
                             ByVal lpPrefixString As String, _
                             ByVal wUnique As Integer, _
                             ByVal lpTempFileName As StringBuilder) _
                         As Integer
#End Region

#Region "Form処理定義"

    ''' <summary>
    ''' フォームの初期化
    ''' </summary>
    Private Sub frmDssEtaxCertKakunin_Load(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) Handles MyBase.Load
        'フォーカス設定
        Me.Activate()
        ' If CertificateData was never set, the null access lands in this Catch, so the labels
        ' keep their designer text and a message is shown.
        Try


            '電子証明書の内容項目を設定
            Me.lblHakkoSaki2.Text = Me.m_CertificateData.Subject
            Me.lblHakkoMoto2.Text = Me.m_CertificateData.Issuer
            ' The validity period is shown as one range, start and end joined by a wave dash, such
            ' as "start～end".
            Me.lblYukoKigen2.Text = Me.m_CertificateData.NotBeforeLoc & "～" & _
                                    Me.CertificateData.NotAfterLoc

          
        Catch ex As Exception
            'メッセージ表示
            Dim msg As DssMessageDialog = New DssMessageDialog
            msg.ShowMessage("ID_000", _
                            "証明書内容表示画面表示の処理でエラーが発生しました。", "", "", "")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' 戻るクリック時の処理
    ''' </summary>
    Private Sub btnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        'Retrunを返す
        Me.DialogResult = System.Windows.Forms.DialogResult.Retry
        ' Retry is separate from Cancel so the caller can tell going back apart from abandoning
        ' the dialog.
        Me.Close()
    End Sub

    ''' <summary>
    ''' OKボタンクリック処理
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        '電子署名実施を実行
        If SignatureExec() = False Then
            ' A failed signing returns Cancel, the same as the Cancel button; its error message
            ' has already been shown inside SignatureExec.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' キャンセルボタンクリック処理
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'Cancelを返す
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#Region "メソッド定義"
    ''' <summary>
    ''' 電子署名実施メソッド
    ''' </summary>
    ''' <returns>True：正常　False:例外</returns>
    Private Function SignatureExec() As Boolean
        ' The form is disabled while the signing call runs synchronously, which blocks a second OK
        ' click.
        Try
            '画面ロック
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            '署名を処理を呼び出す
            Me.m_SignatureCert.SignToReport(Me.certData.XTXFilePath, certData.SigunatureUser)

            ' Returning here still runs the Finally block, so the form is unlocked on success as
            ' well as on failure.
            Return True
        Catch ex As Exception

            Dim msg As DssMessageDialog = New DssMessageDialog
            msg.ShowMessage("ID_015", ex.Message, "", "", "")
            Return False
        Finally
            '画面アンロック
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try
    End Function

#End Region

End Class

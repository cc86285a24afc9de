''' <summary>
''' Lets the user choose a signing certificate, either from an IC card provider in a combo box or
''' from a certificate file with a password, and acts on the choice according to ProcessType. Load
''' builds a provider list through a new DssEtaxSigner, narrows it by ProcessType and binds the
''' TypeName values to the combo box, so combo indexes match cspList indexes. The option buttons and
''' text inputs enable the controls and the OK button through the two Setting helpers. OK either
''' reads the certificate and shows a confirmation dialog, or checks the input against the login's
''' message box authority. ProcessType must be set before the form loads.
''' </summary>
Public Class frmDssEtaxCertShitei
    ''' <summary>
    ''' Created in Load and passed to the confirmation dialog; the Disposed handler releases it.
    ''' </summary>
    Public dssSigner As DssEtaxSigner           'クラスモジュールの参照
    ''' <summary>
    ''' Set by GetCertData; it keeps its previous value when a read throws.
    ''' </summary>
    Public dssCertData As DssCertificateData    '共通IFにおける証明書情報の格納先
    ''' <summary>
    ''' The provider list after filtering in Load; entry i matches combo item i because the combo
    ''' items are built from this array in order.
    ''' </summary>
    Private cspList As DssEtaxSigner.CertTypeInfo()
    Private loginData As DssLoginData
    ''' <summary>
    ''' Backing field for CertFilePath; each file pick replaces it with that file's folder, so the
    ''' next browse opens there.
    ''' </summary>
    Private m_CertFilePath As String
    '処理種別定数
    Enum ProcessTypeCode
        ''' <summary>
        ''' As the first member, SignatureAttachment is 0 and MessageBox is 1; ProcessType stores
        ''' these as Integer.
        ''' </summary>
        SignatureAttachment
        MessageBox
    End Enum
    Public Property CertFilePath() As String
        '証明書参照押下時の参照先
        Get
            Return m_CertFilePath
        End Get
        Set(Value As String)
            m_CertFilePath = Value
        End Set
    End Property
    ''' <summary>
    ''' Any value other than the two codes skips the filtering in Load, and OK then only closes the
    ''' form.
    ''' </summary>
    Public Property ProcessType As Integer
    Private Sub frmDssEtaxCertShitei_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An exception here is shown as a message but leaves the form open, while a Nothing list
        ' closes it.
        Try
            'loginDataに設定された値を読み込む
            loginData = AppMain.MainForm.loginData

            'クラスインスタンスの生成
            dssSigner = New DssEtaxSigner

            'CSP情報一覧の取得
            cspList = dssSigner.GetCspInfoList(AppMain.MainForm.getPath.GetCspInfoFileFilePath())
            ' Each purpose drops the one provider whose TypeSetInfo equals its string literal, so
            ' signature attachment and message box are never offered the same one of these two.
            If Not cspList Is Nothing Then
                Select Case ProcessType
                    '署名付与の処理種別の場合
                    Case ProcessTypeCode.SignatureAttachment
                        cspList = cspList.Where(Function(csp) (csp.TypeSetInfo <> "JPKI Crypto Service Provider for Auth")).ToArray()
                        '送信メッセージボックスの処理種別の場合
                    Case ProcessTypeCode.MessageBox
                        cspList = cspList.Where(Function(csp) (csp.TypeSetInfo <> "JPKI Crypto Service Provider for Sign")).ToArray()

                    Case Else
                        Exit Select
                End Select
            End If
            ' GetCertData and OK index cspList by SelectedIndex, which only works while the items
            ' keep cspList order.
            If Not cspList Is Nothing Then
                '認証局サービス名コンボボックス作成
                Dim cspTypeList As New ArrayList
                For i As Integer = 0 To cspList.Length - 1
                    cspTypeList.Add(cspList(i).TypeName)
                Next
                cboNinshoServiceName.DataSource = cspTypeList
            Else
                '処理継続不能の場合
                Dim msgCls As New DssMessageDialog
                msgCls.ShowMessage("ID_000", "CSP情報の取得に失敗しました。", "", "", "")
                Me.Close()
            End If
        Catch ex As Exception
            Dim msgCls As New DssMessageDialog
            msgCls.ShowMessage("ID_000", ex.Message, "", "", "")
        End Try
    End Sub
    Private Sub frmDssEtaxCertShitei_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Runs when the form is disposed, including after Load closes it.
        dssSigner.SignerDispose()
    End Sub
    Private Sub btnReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReference.Click
        Dim openFileDialog As New OpenFileDialog                                                      'ファイル選択インスタンス生成
        ' Opens in CertFilePath or in the folder of the previous pick; the filter offers PFX/P12,
        ' CER/CRT and SPC/P7B files.
        openFileDialog.InitialDirectory = m_CertFilePath                                              '初期参照先設定
        openFileDialog.Filter = "Personal Information Exchange(*.pfx;*.p12)|*.pfx;*.p12|X509 証明書(*.cer;*.crt)|*.cer;*.crt|PKCS #7 証明書(*.spc;*.p7b)|*.spc;*.p7b"    '拡張子指定
        If openFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then          'ファイル選択ダイアログの表示
            txtFileName.Text = openFileDialog.FileName
            'ファイル参照選択された時のディレクトリを保持し,初期参照先とする
            m_CertFilePath = System.IO.Path.GetDirectoryName(openFileDialog.FileName)
            txtPassword.Focus()
        End If
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Select Case ProcessType
            Case ProcessTypeCode.SignatureAttachment
                ' When the read fails, GetCertData has already shown the error, and GoTo skips
                ' Me.Close so the user can correct the input.
                If GetCertData() = True Then
                    Using dlg As New frmDssEtaxCertKakunin
                        '署名付き添付文書を利用する画面で証明書選択してきた時の呼び出し
                        dlg.CertificateData = dssCertData
                        dlg.SignatureCert = dssSigner
                        dlg.ShowDialog(Me)

                        Select Case dlg.DialogResult
                            ' Retry returns before Me.Close, so this form stays open for another
                            ' choice; OK, Cancel and any other result fall through to the close
                            ' below.
                            Case Windows.Forms.DialogResult.Retry
                                ' 再入力が指定された場合は,
                                ' 画面に制御を返す
                                Return
                            Case Windows.Forms.DialogResult.OK
                                ' 次画面に処理を移す
                                DialogResult = Windows.Forms.DialogResult.OK
                            Case Windows.Forms.DialogResult.Cancel
                                ' キャンセル,あるいは,処理を取り消す
                                DialogResult = Windows.Forms.DialogResult.Cancel
                            Case Else
                                ' 未定義のケースの場合,エラー処理をする
                                Dim msgCls As New DssMessageDialog
                                msgCls.ShowMessage("ID_000", "未定義のボタンが選択されました。", "", "", "")
                        End Select
                    End Using
                Else
                    GoTo InErr
                End If
            Case ProcessTypeCode.MessageBox
                '送信メッセージボックスからの呼びだしだった場合入力された情報の妥当性チェックを行う。
                Dim cspName As String = ""
                ' For file reference cspName stays empty and the file name and password carry the
                ' certificate instead.
                If optICCard.Checked = True Then
                    ' With the file option, cspName stays empty, and the file name and password go
                    ' to the check instead.
                    cspName = cspList(cboNinshoServiceName.SelectedIndex).TypeSetInfo
                End If
                ' The inputs are trimmed before the check. A False result shows ErrMessage and
                ' exits without closing the form.
                If loginData.EtaxCmmInstance.ChkMessageBoxAuthority(optICCard.Checked, cspName, Trim(txtFileName.Text), Trim(txtPassword.Text)) = False Then
                    Dim msgCls As New DssMessageDialog
                    msgCls.ShowMessage("ID_010", loginData.EtaxCmmInstance.ErrMessage, "", "", "")
                    Exit Sub
                End If
                DialogResult = Windows.Forms.DialogResult.OK
            Case Else

        End Select
        Me.Close()
' Only the failed GetCertData path jumps here, and nothing runs after it.
InErr:
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting Cancel before Close lets a ShowDialog caller see Cancel.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub optICCard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optICCard.CheckedChanged
        ' CheckedChanged fires for both the button being checked and the one being cleared; the
        ' Checked guards here and in the helper make the cleared one do nothing.
        If optICCard.Checked = True Then
            'ICカードで署名を行う場合は,ファイル参照に関するコントロールの操作を不許可にする
            cboNinshoServiceName.Enabled = True
            btnReference.Enabled = False
            txtPassword.Enabled = False
        End If

        'UI設定操作
        ICCardSelectSetting()
    End Sub
    Private Sub optFileReference_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFileReference.CheckedChanged
        If optFileReference.Checked = True Then
            'ファイル参照で署名を行う場合は,ICカードに関するコントロールの操作を不許可にする
            cboNinshoServiceName.Enabled = False
            btnReference.Enabled = True
            txtPassword.Enabled = True
        End If

        'UI設定操作
        FileReferenceSelectSetting()
    End Sub
    ''' <summary>
    ''' Binding the DataSource in Load can raise this event, which updates the OK button for the
    ''' first item.
    ''' </summary>
    Private Sub cboNinshoServiceName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNinshoServiceName.SelectedIndexChanged
        'UI設定操作
        ICCardSelectSetting()
    End Sub
    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        'UI設定操作
        FileReferenceSelectSetting()
    End Sub
    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        'UI設定操作
        FileReferenceSelectSetting()
    End Sub
    ''' <summary>
    ''' Enables OK only when the IC card option is on and the combo shows text; for the file option
    ''' it leaves the other helper's decision alone.
    ''' </summary>
    Private Sub ICCardSelectSetting()
        If optICCard.Checked = True Then
            If String.IsNullOrEmpty(cboNinshoServiceName.Text) = False Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both fields must be non-empty. For example, a chosen file with an empty password keeps OK
    ''' disabled.
    ''' </summary>
    Private Sub FileReferenceSelectSetting()
        If optFileReference.Checked = True Then
            If String.IsNullOrEmpty(txtFileName.Text) = False AndAlso String.IsNullOrEmpty(txtPassword.Text) = False Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
        End If
    End Sub
    Private Function GetCertData() As Boolean
        Dim cspData As DssEtaxSigner.CertTypeInfo = Nothing
        ' Nothing for a Boolean is False, so result only becomes True after a read succeeds.
        Dim result As Boolean = Nothing
        '変数初期化
        cspData = New DssEtaxSigner.CertTypeInfo
        '選択されたオプションボタンによって処理を分岐
        'ボタンポジションのインデックス値格納
        If optICCard.Checked = True Then
            ' This index is also the cspList index, because the combo was bound from cspList in
            ' order.
            Dim cspSelected As Integer = cboNinshoServiceName.SelectedIndex
            'ポジションに該当するCSP情報を格納
            cspData.TypeSetInfo = cspList(cspSelected).TypeSetInfo
            cspData.TypeName = cspList(cspSelected).TypeName
        End If
        '証明書情報を取得
        Try
            If optICCard.Checked = True Then
                ' An exception from either read is shown under ID_014 and turns into False.
                dssCertData = dssSigner.GetICCardCertInfo(cspData)
            Else
                dssCertData = dssSigner.GetCertFileInfo(txtFileName.Text, txtPassword.Text)
            End If
            ' True means only that the read returned without an exception; the value stored in
            ' dssCertData is not checked.
            result = True
        Catch ex As Exception
            Dim msgCls As New DssMessageDialog
            msgCls.ShowMessage("ID_014", ex.Message(), "", "", "")
            result = False
        End Try
        Return result
    End Function

End Class

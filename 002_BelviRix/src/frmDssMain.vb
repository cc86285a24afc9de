' Runs the main window of a tool that loads an XTX filing file, shows its taxpayer and procedure,
' attaches signatures, and either sends the file or opens the message box through a
' DssEtaxCommunication instance. Start-up loads the local INI into iniData, checks the CSV
' definition files and creates etaxCom. If either step fails, the form closes at once through
' exitFlg. Every file, whether dropped, browsed or passed in dropCertFile, goes through
' CheckCertFile, which validates the XML, fills certData and copies the file into a temporary edit
' folder used for signing and sending. A confirmed close logs out, saves the folders and window
' position, and empties that folder.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Keeps the session state that its handlers share. iniData mirrors the local INI SYSTEM section
''' and is written back on close. certData holds the loaded file's IDs, names, signature count and
''' edit-copy path. loginData carries the typed user ID and the etaxCom instance. exitFlg lets a
''' start-up failure close the form without the quit dialog.
''' </summary>
Public Class frmDssMain
#Region "Windows API関数"
    ''' <summary>
    ''' Reads one INI value and returns the number of characters copied into the buffer, so
    ''' GetINIFileData treats a zero result as a missing key or an empty value.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Private Shared Function GetPrivateProfileString(ByVal lpAppName As String, _
                                                ByVal lpKeyName As String, _
                                                ByVal lpDefault As String, _
                                                ByVal lpReturnedString As StringBuilder, _
                                                ByVal nSize As Integer, _
                                                ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Writes one key into an INI section. A zero return means the write failed, which
    ''' WriteSettingInfo turns into False.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Private Shared Function WritePrivateProfileString(ByVal lpAppName As String, _
                                                  ByVal lpKeyName As String, _
                                                  ByVal lpReturnedString As String, _
                                                  ByVal lpFileName As String) As Integer
    End Function
#End Region

#Region "定数"
    ''' <summary>
    ''' ヘルプセクション名
    ''' </summary>
    Private Const HelpSectionName As String = "HELP"
    ''' <summary>
    ''' ヘルプキー(起動時)
    ''' </summary>
    Private Const HelpURIKey As String = "main"
    ''' <summary>
    ''' デバッグセクション
    ''' </summary>
    Private Const DebugSectionName As String = "DEBUG"
    ''' <summary>
    ''' デバッグの出力パスのキー
    ''' </summary>
    Private Const DebugLogPathKey As String = "log"
    ''' <summary>
    ''' システムセクション
    ''' </summary>
    Private Const SystemSectionName As String = "SYSTEM"
    ''' <summary>
    ''' e-tax通信クライアント（デモ）使用フラグキー
    ''' </summary>
    Private Const EtaxDemoKey As String = "etaxdemo"
    ''' <summary>
    ''' 様式制限キー
    ''' </summary>
    Private Const YoshikiKey As String = "yoshiki_limit"
    ''' <summary>
    ''' xtxファイル確認時のデフォルトパスのキー
    ''' </summary>
    Private Const XtxfolderKey As String = "xtxfolder"
    ''' <summary>
    ''' 証明書確認時のデフォルトパスのキー
    ''' </summary>
    Private Const CertfolderKey As String = "certfolder"
    ''' <summary>
    ''' 電子署名情報表示ウィンドウ座標キー(X座標)
    ''' </summary>
    Private Const XKey As String = "x"
    ''' <summary>
    ''' 電子署名情報表示ウィンドウ座標キー(Y座標)
    ''' </summary>
    Private Const YKey As String = "y"
    ''' <summary>
    ''' ルートタグ
    ''' </summary>
    Private Const RootTag As String = "DATA"
    ''' <summary>
    ''' 署名情報タグ
    ''' </summary>
    Private Const SignTag As String = "dsig:Signature"
    ''' <summary>
    ''' 内容タグ
    ''' </summary>
    Private Const ContTag As String = "CONTENTS"
    ''' <summary>
    ''' ＩＴタグ
    ''' </summary>
    Private Const ITTag As String = "IT"
    ''' <summary>
    ''' 納税者識別番号タグ
    ''' </summary>
    Private Const NozeishaIDTag As String = "NOZEISHA_ID"
    ''' <summary>
    ''' 納税者名タグ
    ''' </summary>
    Private Const NozeishaNMTag As String = "NOZEISHA_NM"
    ''' <summary>
    ''' 代理人識別番号タグ
    ''' </summary>
    Private Const DairiIDTag As String = "DAIRI_ID"
#End Region

#Region "メンバー変数"
    ''' <summary>初期設定情報</summary>
    Public iniData As New LocalSettingINIData
    ''' <summary>ログイン関連情報格納クラス</summary>
    Public loginData As New DssLoginData
    ''' <summary>XTX・証明書関連情報格納クラス</summary>
    Public certData As New DssXTXCertData
    ''' <summary>ファイルパス取得クラス</summary>
    Public getPath As New DssGetPath
    ''' <summary>ドロップ処理のファイルパス</summary>
    Public dropCertFile As String = ""
    ''' <summary>ヘルプ表示パス</summary>
    Private helpPath As String
    ''' <summary>e-tax通信クラス</summary>
    Private etaxCom As DssEtaxCommunication
    ''' <summary>強制終了フラグ</summary>
    Private exitFlg As Boolean = False
#End Region

#Region "構造体"
    ''' <summary>
    ''' ローカル設定ファイルのデータを格納する構造体
    ''' </summary>
    Structure LocalSettingINIData
        ''' <summary>ファイルパス</summary>
        Public filePath As String
        ''' <summary>e-tax通信クライアント（デモ）使用フラグ</summary>
        Public etaxDemo As String
        ''' <summary>様式制限</summary>
        Public yoshikiLimit As String
        ''' <summary>XTXファイル取得フォルダパス</summary>
        Public xtxFolder As String
        ''' <summary>証明書ファイル取得フォルダパス</summary>
        Public certFolder As String
        ''' <summary>ウィンドウ座標(X座標)</summary>
        Public x As String
        ''' <summary>ウィンドウ座標(Y座標)</summary>
        Public y As String
    End Structure
#End Region

#Region "イベントハンドラ"
    ''' <summary>
    ''' フォームロードイベントハンドラ
    ''' </summary>
    Private Sub frmDssMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The title comes from the assembly information. AllowDrop is needed before the DragEnter
        ' and DragDrop handlers below receive any files.
        Me.Text = My.Application.Info.Title
        Me.AllowDrop = True

        ' The value labels start blank and are filled by DisplayXTXInfo once CheckCertFile accepts
        ' a file.
        lblNozeisha2.Text = ""
        lblTetsuzuki2.Text = ""
        lblSignature2.Text = ""

        ' The login status text is rebuilt in frmDssMain_Activated each time the window regains
        ' focus.
        tslLoginInfo.Text = ""

        'Logger設定
        Dim sGlobalPath As String = getPath.GetGlobalSettingINIPath()
        'ローカル設定ファイルの読込み
        Dim sDebugPath As String = String.Empty
        ' The log path comes only from the DEBUG section of the global INI. If the file or the key
        ' is absent, SetLogPath is not called before the start-up entry is logged.
        If File.Exists(sGlobalPath) Then
            If GetINIFileData(sGlobalPath, DebugSectionName, DebugLogPathKey, sDebugPath) = True Then
                'Debug出力パスがローカル設定ファイルに記載されていれば
                'Loggerのアウトプットパスをセット
                Logger.SetLogPath(sDebugPath)
            End If
        End If

        'ログメッセージ（起動）
        Logger.PutLog("ツール起動")

        ' Centring is only a placeholder that is replaced by the saved coordinates once the checks
        ' pass. GetLocalINIInfo must run before DBFileCheck and CreateEtaxCmmInstance, because
        ' they read yoshikiLimit and etaxDemo from iniData.
        Me.StartPosition = FormStartPosition.CenterScreen

        'ローカル初期設定ファイルから情報取得
        GetLocalINIInfo(iniData)

        'DB関連のチェック
        If DBFileCheck() = False Then
            ' Close from inside Load still raises FormClosing. Setting exitFlg first makes that
            ' handler skip the quit confirmation, the logout and the INI write-back.
            exitFlg = True
            Me.Close()
            Exit Sub
        End If

        'e-tax通信インスタンス生成
        If Not CreateEtaxCmmInstance() Then
            ' Uses the same silent close when DssEtaxCommunication cannot be created. Without
            ' exitFlg, FormClosing would reach Logout and read IsLogin on an etaxCom that was
            ' never assigned.
            exitFlg = True
            Me.Close()
            Exit Sub
        End If

        '初期位置をセット（保存した位置が中央表示より優先される）
        Me.StartPosition = FormStartPosition.Manual
        ' The coordinates are stored as strings. When the INI lacked x or y, GetLocalINIInfo
        ' substituted the form's Location at that moment, so that coordinate stays unchanged here.
        Me.Location = New Point(CInt(iniData.x), CInt(iniData.y))

        'イニシャライズファイルドロップが行われていれば
        If Not String.IsNullOrEmpty(dropCertFile) Then
            'ファイルパスが絶対パスでなければ
            If Not Path.IsPathRooted(dropCertFile) Then
                '絶対パスに変換
                Dim targetUri As System.Uri = New System.Uri(Directory.GetCurrentDirectory + "\")

                ' A relative path is resolved against the current directory. The trailing
                ' backslash makes the base Uri a folder, so base C:\work\ and "in\a.xtx" give
                ' LocalPath C:\work\in\a.xtx. Without the backslash, the last folder name would be
                ' replaced. The result of the check is not used here, because CheckCertFile has
                ' already shown its own message on failure.
                Dim resultUri As System.Uri = New System.Uri(targetUri, dropCertFile)
                'ドロップされたファイルパスをセット
                dropCertFile = resultUri.LocalPath

            End If
            'ファイルチェック
            CheckCertFile(dropCertFile)
        End If

    End Sub

    ''' <summary>
    ''' フォームドラッグエンターイベントハンドラ
    ''' </summary>
    Private Sub frmDssMain_DragEnter(sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' Activating the form brings it forward while a file is dragged over it. Only file-drop
        ' data is given the Copy effect.
        Me.Activate()
        ' Other data formats leave the effect as it was, so a drop of text or other data is not
        ' accepted here.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'コントロール内にドラッグされたとき実行される
            'ドラッグされたデータ形式を調べ、ファイルのときはコピーとする
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

    ''' <summary>
    ''' フォームドラッグアンドドロップイベントハンドラ
    ''' </summary>
    Private Sub frmDssMain_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' A drop is ignored while any second form is open or while AppMain.isDisplayDialog is set
        ' (for example during the Browse dialog), so the loaded file cannot change under an open
        ' dialog.
        Dim isCertFileRead As Boolean = False

        '表示中のメインフォーム以外のFormが存在するか？または、モーダルダイアログの表示中なのか？
        If Application.OpenForms.Count >= 2 Or AppMain.isDisplayDialog = True Then

            '表示している場合には、ドラッグドロップは無効とする

        Else
            '編集中のファイルがあれば警告メッセージを表示する
            If certData.IsEditingFile Then
                ' IsEditingFile is set after a successful signature. Message ID_021 then names the
                ' current file, and Cancel keeps it and discards the drop.
                Dim oDialog As New DssMessageDialog
                Dim dialogResult As DialogResult
                dialogResult = oDialog.ShowMessage("ID_021", txtDataFile.Text, "", "", "")

                'キャンセルならドラッグドロップは無効とする
                If dialogResult = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End If

            'XTXファイルパス取得
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                ' Only the first of several dropped files is checked.
                Dim filePath() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
                If filePath.Length >= 1 Then
                    'ファイル（申告データ）チェック
                    isCertFileRead = CheckCertFile(filePath(0))
                End If
            End If
            ' The edit flag is cleared only when the new file was accepted. A rejected drop leaves
            ' the flag set for the earlier file.
            If isCertFileRead Then
                '編集中はクリア
                If certData.IsEditingFile Then
                    certData.IsEditingFile = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' フォームアクティベートイベントハンドラ
    ''' </summary>
    Private Sub frmDssMain_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated

        ' This runs on every activation, so a login done in a child dialog appears once focus
        ' returns. The ID shown is the one copied into loginData just before logging in, not the
        ' current text box value.
        If etaxCom.IsLogin Then
            tslLoginInfo.Text = "ログイン中："
            tslLoginInfo.Text += loginData.UserIDNumber
        Else
            tslLoginInfo.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' フォームクロージングイベントハンドラ
    ''' </summary>
    Private Sub frmDssMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        '強制終了フラグが立っていなければ
        If exitFlg = False Then

            Dim oDialog As New DssMessageDialog
            Dim dialogResult As DialogResult

            ' ID_002 asks for confirmation to quit. OK runs the shutdown steps below, and any
            ' other result cancels the close.
            dialogResult = oDialog.ShowMessage("ID_002", "", "", "", "")
            If dialogResult = System.Windows.Forms.DialogResult.OK Then
                'ログアウト処理
                Logout()
                'デフォルトフォルダパスをiniファイルに書き込む
                WriteSettingInfo(iniData.filePath, XtxfolderKey, iniData.xtxFolder)
                ' The folders are the ones last kept by an accepted Browse or certificate dialog,
                ' or the Personal-folder defaults. The write results are not checked, so a failed
                ' write leaves the older values for the next start.
                WriteSettingInfo(iniData.filePath, CertfolderKey, iniData.certFolder)
                'ウィンドウ位置情報をiniファイルに書き込む
                WriteSettingInfo(iniData.filePath, XKey, Me.Location.X.ToString)
                ' Both keys are written to the SYSTEM section.
                WriteSettingInfo(iniData.filePath, YKey, Me.Location.Y.ToString)

                ' Only files directly inside the edit folder are deleted; subfolders and the
                ' folder itself stay. An IO error is logged and the close still proceeds.
                Try

                    'エラーの原因となるファイルが残らないようにフォルダ削除
                    Dim sDeleteFolderPath As String = getPath.GetTempEditFileFolderPath()
                    'フォルダ内のファイルを削除
                    If Directory.Exists(sDeleteFolderPath) Then
                        Dim files As String() = Directory.GetFiles(sDeleteFolderPath)
                        For i As Integer = 0 To files.Length - 1
                            File.Delete(files(i))
                        Next
                    End If
                Catch ex As Exception
                    Logger.PutLog("ファイル削除エラー：[" & ex.Message & "]")
                End Try
            Else
                ' Cancelling the event keeps the window open. This also covers a close requested
                ' through btnEnd.
                e.Cancel = True
            End If

            ' The exit entry is logged only when the close really goes ahead. Start-up failures
            ' with exitFlg set skip it.
            If Not e.Cancel Then Logger.PutLog("ツール終了")

        End If

    End Sub

    ''' <summary>
    ''' 「参照」ボタン押下イベントハンドラ
    ''' </summary>
    Private Sub btnReference_Click(sender As Object, e As EventArgs) Handles btnReference.Click
        Dim isCertFileRead As Boolean = False

        '編集中のファイルがあれば警告メッセージを表示する
        If certData.IsEditingFile Then

            Dim oDialog As New DssMessageDialog
            Dim dialogResult As DialogResult
            ' This is the same unsent-signature warning as for a drop. Cancel keeps the current
            ' file and opens no dialog.
            dialogResult = oDialog.ShowMessage("ID_021", txtDataFile.Text, "", "", "")

            'キャンセルは開かないで終了
            If dialogResult = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

        End If

        '開く参照ウィンドウ表示中フラグをセット
        AppMain.isDisplayDialog = True

        'xtxファイルを開く(OpenFileDialog)オブジェクト生成
        Dim opnFile As New OpenFileDialog
        'xtxファイルの初期保存場所をセット
        opnFile.InitialDirectory = iniData.xtxFolder
        '拡張子を設定
        opnFile.Filter = "申告・申請等データファイル (*.xtx)|*.xtx"

        ' isDisplayDialog, set just above, blocks drops while the dialog is open. The dialog
        ' reopens after each rejected file, so the user can keep choosing until CheckCertFile
        ' accepts one or they cancel.
        While opnFile.ShowDialog(Me) = DialogResult.OK
            isCertFileRead = CheckCertFile(opnFile.FileName)
            If isCertFileRead Then
                ' Only an accepted file updates the remembered folder, which FormClosing writes to
                ' the INI under xtxfolder.
                Me.iniData.xtxFolder = Path.GetDirectoryName(opnFile.FileName)
                If certData.IsEditingFile = True Then
                    certData.IsEditingFile = False
                End If
                Exit While
            End If
        End While

        '開く参照ウィンドウ表示中フラグをリセット
        AppMain.isDisplayDialog = False

    End Sub

    ''' <summary>
    ''' 「ヘルプ」ボタン押下イベントハンドラ
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click

        ' DisplayHelp returns False when the global INI or its HELP/main key is missing, or when
        ' opening the target throws. ID_022 reports this.
        If DisplayHelp() = False Then
            '失敗した場合エラーダイアログを表示
            Dim oDialog As New DssMessageDialog()
            oDialog.ShowMessage("ID_022", "", "", "", "")
        End If

    End Sub

    ''' <summary>
    ''' 「電子署名」ボタン押下イベントハンドラ
    ''' </summary>
    Private Sub btnSignature_Click(sender As Object, e As EventArgs) Handles btnSignature.Click

        '利用識別者識別番号の長さが不正なら
        If txtUserIDNumber.Text.Length < 16 Then

            ' A user ID shorter than 16 characters cannot serve as the signer, so
            ' frmDssSignatureSelect picks one and Cancel there aborts signing. With 16 or more
            ' characters, the typed ID becomes certData.SigunatureUser directly.
            Using frmDssSignatureSelect As New frmDssSignatureSelect
                '電子署名選択画面表示
                frmDssSignatureSelect.ShowDialog(Me)

                'ダイアログボックスが閉じられたとき[キャンセル]が選択されていればイベントから抜ける
                If (frmDssSignatureSelect.DialogResult = DialogResult.Cancel) Then
                    Exit Sub
                End If
            End Using
        Else
            '有効な利用者識別番号が入力されたいれば
            certData.SigunatureUser = txtUserIDNumber.Text
        End If

        '証明書指定画面(証明書インストール)
        Using cerShitei As New frmDssEtaxCertShitei With {.ProcessType = frmDssEtaxCertShitei.ProcessTypeCode.SignatureAttachment}

            ' The certificate dialog starts in the remembered certificate folder. It may hand back
            ' another folder, which is kept unless empty and saved on close.
            cerShitei.CertFilePath = iniData.certFolder
            '証明書選択画面表示
            cerShitei.ShowDialog(Me)

            'フォルダパスが空でないとき
            If Not String.IsNullOrEmpty(cerShitei.CertFilePath) Then
                iniData.certFolder = cerShitei.CertFilePath
            End If

            '署名が行われたとき
            If cerShitei.DialogResult = System.Windows.Forms.DialogResult.OK Then

                '署名数取得・セット
                certData.SigunatureNum = GetEtaxSignatureCount(certData.XTXFilePath)
                ' Signatures are recounted from the edit copy at XTXFilePath, not from the file
                ' the user opened.
                lblSignature2.Text = certData.SigunatureNum.ToString

                ' Sending is enabled here only with a full-length ID. Otherwise
                ' txtUserIDNumber_TextChanged enables it once 16 characters are entered and the
                ' count is above zero.
                If txtUserIDNumber.Text.Length >= 16 Then
                    btnSend.Enabled = True
                End If
                '完了ダイアログを表示
                Dim oDialog As New DssMessageDialog
                oDialog.ShowMessage("ID_003", "", "", "", "")
                ' Marks the copy as signed but unsent. The next drop or Browse then asks for
                ' confirmation through ID_021.
                certData.IsEditingFile = True
            End If
        End Using

    End Sub

    ''' <summary>
    ''' 「メッセージ一覧」ボタン押下イベントハンドラ
    ''' </summary>
    Private Sub btnMessage_Click(sender As Object, e As EventArgs) Handles btnMessage.Click
        Dim dr As DialogResult

        ' LogoutCheck returns False when the user is logged in under another ID and declines to
        ' log out, and in that case nothing else happens.
        If LogoutCheck() Then

            'ログイン画面オープン
            loginData.UserIDNumber = txtUserIDNumber.Text
            ' The typed ID is recorded before logging in, so LogoutCheck and the status strip
            ' compare against it later. The login dialog runs in MESSAGE mode, and Cancel aborts.
            If Not etaxCom.IsLogin Then
                Using frmDssEtaxLogin As New frmDssEtaxLogin
                    frmDssEtaxLogin.Mode = frmDssEtaxLogin.LOGIN_MODE.MESSAGE
                    frmDssEtaxLogin.ShowDialog(Me)

                    'キャンセルボタン押下ならイベントから抜ける
                    If frmDssEtaxLogin.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                End Using

            End If

            '電子証明書未格納で税理士がログインしていたら
            If loginData.UserIDNumber.StartsWith("1") OrElse etaxCom.IsZeirishiLogin Then

                ' This applies for an ID starting with "1" or an IsZeirishiLogin session. If
                ' etaxCom reports NotCert, frmDssMenuEtaxMsgSelect offers a choice. NinshoAri
                ' opens the certificate dialog, where Cancel aborts. Any other choice records
                ' CertNashi. Cancelling the chooser aborts the whole action. All other cases go
                ' straight to the message box.
                If etaxCom.IsLogin Then
                    If etaxCom.IsMessageBoxCertAri = DssEtaxCommunication.MsgboxCert.NotCert Then
                        Using menuMsgSelect As New frmDssMenuEtaxMsgSelect
                            dr = menuMsgSelect.ShowDialog(Me)
                            If dr = System.Windows.Forms.DialogResult.OK Then
                                If menuMsgSelect.SelectNumber = frmDssMenuEtaxMsgSelect.SelNo.NinshoAri Then
                                    Using frmDssEtaxCertShitei As New frmDssEtaxCertShitei With {.ProcessType = frmDssEtaxCertShitei.ProcessTypeCode.MessageBox}
                                        dr = frmDssEtaxCertShitei.ShowDialog(Me)
                                        If dr = System.Windows.Forms.DialogResult.Cancel Then
                                            Exit Sub
                                        End If
                                    End Using

                                Else
                                    etaxCom.IsMessageBoxCertAri = DssEtaxCommunication.MsgboxCert.CertNashi
                                End If
                            Else
                                Exit Sub
                            End If
                        End Using
                    End If
                End If

            End If
            '通常納税者のメッセージボックスを表示
            Using frmDssMessageBox As New frmDssMessageBox
                ' JUSHIN mode is used when the button is pressed directly. After a send, SOKUJI
                ' mode is used instead.
                frmDssMessageBox.MsgMode = frmDssMessageBox.MSG_MODE.JUSHIN
                frmDssMessageBox.ShowDialog(Me)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' 「送信」ボタン押下イベントハンドラ
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Dim dr As DialogResult

        If LogoutCheck() Then

            'ログイン画面オープン
            loginData.UserIDNumber = txtUserIDNumber.Text
            ' The login runs in STANDARD mode here, and Cancel leaves the file loaded and unsent.
            If Not etaxCom.IsLogin Then
                Using frmDssEtaxLogin As New frmDssEtaxLogin
                    frmDssEtaxLogin.Mode = frmDssEtaxLogin.LOGIN_MODE.STANDARD
                    frmDssEtaxLogin.ShowDialog(Me)

                    'キャンセルボタン押下ならイベントから抜ける
                    If frmDssEtaxLogin.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                End Using

            End If

            '完了ダイアログを表示
            Dim oDialog As New DssMessageDialog
            ' ID_001 confirms the send. Cancel keeps both the file and the login as they are.
            dr = oDialog.ShowMessage("ID_001", "", "", "", "")
            'キャンセルはイベントから抜ける
            If dr = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            'ｅ－ｔａｘ通信・送信開始
            If SendXTXFile(getPath.GetResBoxFolderPath(loginData.UserIDNumber)) Then

                ' The result folder is derived from the user ID recorded at login. The SOKUJI
                ' message box opens only after SendXTXFile succeeds.
                Using frmDssMessageBox As New frmDssMessageBox
                    frmDssMessageBox.MsgMode = frmDssMessageBox.MSG_MODE.SOKUJI
                    frmDssMessageBox.ShowDialog(Me)
                End Using

            End If

            ' The file and its displayed data are reset after every confirmed send attempt,
            ' whether it succeeded or not, so the file must be loaded again before another send.
            InitializeSetting()

        End If

    End Sub

    ''' <summary>
    ''' 「終了」ボタン押下時イベントハンドラ
    ''' </summary>
    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        ' This goes through FormClosing, so the quit confirmation and the INI write-back still
        ' apply.
        Me.Close()
    End Sub

    ''' <summary>
    ''' XTXファイルパスが設定されたら
    ''' </summary>
    Private Sub txtDataFile_TextChanged(sender As Object, e As EventArgs) Handles txtDataFile.TextChanged

        ' This also fires when InitializeSetting clears the path. DisplayXTXInfo then runs with
        ' the certData still present, and InitializeSetting disables the button again afterwards.
        btnSignature.Enabled = True

        '申請情報表示
        DisplayXTXInfo()

        '利用者識別番号が16桁
        If txtUserIDNumber.Text.Length = 16 Then


            'メッセージボタン使用可
            btnMessage.Enabled = True

            '署名数が設定されていれば送信可
            If certData.SigunatureNum > 0 Then
                ' Sending needs exactly 16 characters in the user ID and at least one signature
                ' counted by CheckCertFile. With any other length, both buttons keep their
                ' previous state.
                btnSend.Enabled = True
            Else
                btnSend.Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' 利用者識別番号が選択されたら
    ''' </summary>
    Private Sub txtUserIDNumber_TextChanged(sender As Object, e As EventArgs) Handles txtUserIDNumber.TextChanged

        '利用者識別番号が16桁なら
        If txtUserIDNumber.Text.Length = 16 Then

            'メッセージボタン使用可
            btnMessage.Enabled = True

            'XTXファイルセット済み
            If Not String.IsNullOrEmpty(txtDataFile.Text) Then

                ' At exactly 16 characters, signing is allowed once a file path is set. Send
                ' additionally needs a positive signature count.
                btnSignature.Enabled = True

                '署名数が１以上なら送信可
                If certData.SigunatureNum > 0 Then
                    btnSend.Enabled = True
                End If
            End If
        Else
            ' Any other length, for example 15 characters while typing, disables both message and
            ' send until the 16th character is entered.
            btnMessage.Enabled = False
            btnSend.Enabled = False
        End If

    End Sub


#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' DBファイルの存在チェック
    ''' </summary>
    ''' <returns>存在していればTrue</returns>
    Private Function DBFileCheck() As Boolean
        '様式制限が有効で手続ID定義ファイル（tetsuzuki.csv）が存在しなければ
        If iniData.yoshikiLimit = "Y" AndAlso Not File.Exists(getPath.GetTetudukiFilePath()) Then
            'エラーダイアログを表示する
            Dim oDialog As New DssMessageDialog
            ' With yoshiki_limit set to "Y", both the procedure CSV and the form CSV are required,
            ' while the cspinfo CSV is required in every case. Only the first missing file is
            ' shown through ID_011 with its path, and it is logged.
            oDialog.ShowMessage("ID_011", getPath.GetTetudukiFilePath(), "", "", "")
            'ログ出力
            Logger.PutLog("手続ID定義ファイル不在[" & getPath.GetTetudukiFilePath() & "]")
            Return False

            '様式制限が有効で様式ID定義ファイル（yoshiki.csv）が存在しなければ
        ElseIf iniData.yoshikiLimit = "Y" AndAlso Not File.Exists(getPath.GetYoshikiFilePath()) Then
            'エラーダイアログを表示する
            Dim oDialog As New DssMessageDialog

            oDialog.ShowMessage("ID_011", getPath.GetYoshikiFilePath(), "", "", "")
            'ログ出力
            Logger.PutLog("様式ID定義ファイル不在[" & getPath.GetYoshikiFilePath() & "]")
            Return False

            '電子証明書サービス定義ファイル（cspinfo.csv）が存在しなければ
        ElseIf Not File.Exists(getPath.GetCspInfoFileFilePath()) Then
            'エラーダイアログを表示する
            Dim oDialog As New DssMessageDialog

            oDialog.ShowMessage("ID_011", getPath.GetCspInfoFileFilePath(), "", "", "")
            'ログ出力
            Logger.PutLog("電子証明書サービス定義ファイル不在[" & getPath.GetCspInfoFileFilePath() & "]")
            Return False
        End If

        ' All files this method requires are present.
        Return True

    End Function


    ''' <summary>
    ''' e-tax通信インスタンス生成
    ''' </summary>
    ''' <returns>生成に成功すればTrue</returns>
    Private Function CreateEtaxCmmInstance() As Boolean
        Try
            'e-tax通信インスタンス生成
            etaxCom = New DssEtaxCommunication
            ' Only the exact value "Y" turns demo mode on. A missing key was stored as an empty
            ' string, so demo mode is off.
            If iniData.etaxDemo = "Y" Then
                etaxCom.DemoFlg = True
            Else
                etaxCom.DemoFlg = False
            End If
            'ログイン情報インスタンスにセット
            loginData.EtaxCmmInstance = etaxCom
            ' loginData receives the same etaxCom instance, so both refer to one communication
            ' object.
            Return True
        Catch ex As Exception
            Dim oDialog As New DssMessageDialog
            ' The text includes the inner exception message when there is one. Without one, the ?.
            ' operator yields Nothing and the text ends in an empty "()".
            oDialog.ShowMessage("ID_010", ex.Message & vbCrLf & "(" & ex.InnerException?.Message & ")", "", "", "")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' ローカル初期設定ファイルから情報取得
    ''' </summary>
    ''' <param name="Data">取得した情報</param>
    ''' <remarks>情報が取得できなければ空文字列を返す</remarks>
    Private Sub GetLocalINIInfo(ByRef Data As LocalSettingINIData)
        'ファイルパスをプロパティにセット
        Data.filePath = getPath.GetLocalSettingFilePath()

        'ファイルが存在せず、ファイル保存フォルダも存在しなければ
        If Not File.Exists(Data.filePath) AndAlso Not Directory.Exists(Path.GetDirectoryName(Data.filePath)) Then
            'フォルダを作成する
            Directory.CreateDirectory(Path.GetDirectoryName(Data.filePath))
        End If

        '一時ファイル置き場がなければ
        If Not Directory.Exists(getPath.GetTempFolderPath()) Then
            '一時ファイル置き場を作成する
            Directory.CreateDirectory(getPath.GetTempFolderPath())
        End If

        'ユーザ設定ファイルの設定項目をでオブジェクトに設定
        'e-tax通信クライアント（デモ）使用フラグ
        If GetINIFileData(Data.filePath, SystemSectionName, EtaxDemoKey, Data.etaxDemo) = False Then
            ' Load passes iniData itself ByRef, so assigning iniData here changes the same field
            ' as Data. A missing key becomes an empty string, which every "Y" test treats as off.
            iniData.etaxDemo = String.Empty
        End If
        '様式制限
        If GetINIFileData(Data.filePath, SystemSectionName, YoshikiKey, Data.yoshikiLimit) = False Then
            iniData.yoshikiLimit = String.Empty
        End If
        'XTXファイルダイアログデフォルト場所
        If GetINIFileData(Data.filePath, SystemSectionName, XtxfolderKey, Data.xtxFolder) = False Then
            ' A missing folder key falls back to the user's Personal folder, which then becomes
            ' the first Browse location.
            Data.xtxFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
        '証明書ファイルダイアログデフォルト場所
        If GetINIFileData(Data.filePath, SystemSectionName, CertfolderKey, Data.certFolder) = False Then
            Data.certFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
        'ウィンドウ座標
        If GetINIFileData(Data.filePath, SystemSectionName, XKey, Data.x) = False Then
            ' Missing coordinates fall back to the form's Location at this moment, before it is
            ' shown. Load then applies these values unchanged.
            Data.x = Me.Location.X.ToString
        End If
        If GetINIFileData(Data.filePath, SystemSectionName, YKey, Data.y) = False Then
            Data.y = Me.Location.Y.ToString
        End If

    End Sub

    ''' <summary>
    ''' 指定したセクションのキーの値を取得する
    ''' </summary>
    ''' <param name="FileName">iniファイル絶対パス</param>
    ''' <param name="Section">セクション名</param>
    ''' <param name="Key">キー名</param>
    ''' <param name="Value">値格納用</param>
    ''' <returns>取得できればTrue</returns>
    Private Function GetINIFileData(ByVal FileName As String, _
                                    ByVal Section As String, _
                                    ByVal Key As String, _
                                    ByRef Value As String) As Boolean

        ' The buffer holds 256 characters, so a longer value is cut short by the API. On a zero
        ' result, Value is not assigned, so callers keep or supply their own default.
        Dim sb As StringBuilder = New StringBuilder(256)
        '指定したファイル・セクション・キーの値を取得
        If (GetPrivateProfileString(Section, Key, "", sb, sb.Capacity, FileName) <= 0) Then
            Return False
        Else
            Value = sb.ToString
        End If
        Return True
    End Function

    ''' <summary>
    ''' 情報をiniファイルに書き込む
    ''' </summary>
    Private Function WriteSettingInfo(ByVal FileName As String, _
                                      ByVal Key As String, _
                                      ByVal Value As String) As Boolean
        ' The section is always SYSTEM. The result is True when the API reports a nonzero success.
        Dim ret As Boolean = False

        'ウィンドウの座標情報を書き込む
        If WritePrivateProfileString( _
                    SystemSectionName, _
                    Key, _
                    Value, _
                    FileName) <> 0 Then
            ret = True
        End If
        Return ret

    End Function

    ''' <summary>
    ''' カレントユーザーID、手続名、納税者名等を表示
    ''' </summary>
    Private Sub DisplayXTXInfo()

        '利用者識別者IDが設定されていて、かつ現在選択している利用者識別者IDと一致していなければクリア
        If Not certData.NozeishaID.Equals(txtUserIDNumber.Text) AndAlso Not certData.ZeirishiID.Equals(txtUserIDNumber.Text) Then
            ' A user ID that matches neither the file's taxpayer ID nor its representative ID is
            ' cleared. This raises txtUserIDNumber_TextChanged, which disables message and send.
            txtUserIDNumber.Text = String.Empty
        End If

        '利用者識別者ID一覧にXTXファイル記載分のIDを追加（クリア→追加）

        Dim idList As New AutoCompleteStringCollection()
        ' A new collection is attached before filling, so the auto-complete list holds only the
        ' IDs from the current file and nothing from earlier files.
        txtUserIDNumber.AutoCompleteCustomSource = idList
        idList.AddRange({certData.NozeishaID})
        If Not String.IsNullOrEmpty(certData.ZeirishiID) Then
            ' With a representative ID, an empty box is filled only when both IDs are equal. If
            ' NOZEISHA_ID and DAIRI_ID differ, the box stays empty until the user chooses. Without
            ' a representative ID, an empty box takes the taxpayer ID.
            idList.AddRange({certData.ZeirishiID})
            '利用者識別者IDが選択されていない
            '且つ、xtxファイルに記載されている納税者ID/代理人ID（税理士ログイン）が
            '一致する場合にコンボボックスに設定
            If String.IsNullOrEmpty(txtUserIDNumber.Text) AndAlso certData.NozeishaID.Equals(certData.ZeirishiID) Then
                txtUserIDNumber.Text = certData.NozeishaID
            End If

        Else
            If String.IsNullOrEmpty(txtUserIDNumber.Text) Then
                txtUserIDNumber.Text = certData.NozeishaID
            End If
        End If

        'xtxファイルより情報取得(納税者氏名///手続名///)
        'XTX内の納税者情報を表示
        lblNozeisha2.Text = certData.NozeishaName
        lblTetsuzuki2.Text = certData.TetsuzukiName
        ' The signature label shows the count stored by CheckCertFile or by the signing step.
        lblSignature2.Text = certData.SigunatureNum.ToString


    End Sub

    ''' <summary>
    ''' 申請データファイルの検証
    ''' </summary>
    ''' <param name="FileName">xtxファイルパス</param>
    Private Function CheckCertFile(ByVal FileName As String) As Boolean
        ' The file must exist and have the extension .xtx, compared without regard to case, so
        ' a.XTX passes. Failures show ID_020 with the path.
        If Not File.Exists(FileName) Or String.Compare(Path.GetExtension(FileName), ".xtx", True) <> 0 Then
            'エラーダイアログ表示
            Dim oDialog As New DssMessageDialog
            oDialog.ShowMessage("ID_020", FileName, "", "", "")
            Return False
        End If

        Dim xmlData As DssXMLData = Nothing

        'XML文法チェック
        xmlData = CheckXMLStructure(FileName)
        ' Nothing means the XML failed to load or has the wrong structure. As a side effect,
        ' CheckXMLStructure stores the procedure ID and name in certData, and both the form check
        ' and the edit-copy name below depend on them.
        If xmlData Is Nothing Then
            'エラーダイアログ表示
            Dim oDialog As New DssMessageDialog
            oDialog.ShowMessage("ID_013", FileName, "", "", "")
            Return False
        End If

        '様式制限(case Ｙ)
        If iniData.yoshikiLimit = "Y" Then
            '様式ＩＤのデータチェック
            If Not CheckYoshikiID(xmlData.XML_Element.ChildNodes) Then
                'XTXファイルの内容において、様式制限に適合していない可能性があることを伝えるメッセージを表示
                Dim oDialog As New DssMessageDialog
                ' The form check runs only with yoshiki_limit set to "Y". It inspects the direct
                ' children of the CONTENTS element returned by CheckXMLStructure.
                oDialog.ShowMessage("ID_019", FileName, "", "", "")
                Return False
            End If
        End If

        '納税者ID・代理人ID存在チェック
        If Not CheckUserID(xmlData) Then
            'エラーダイアログ表示
            Dim oDialog As New DssMessageDialog
            ' CheckUserID fails when CONTENTS has no IT element or IT has no NOZEISHA_ID text. On
            ' success it stores the taxpayer name and both IDs.
            oDialog.ShowMessage("ID_020", FileName, "", "", "")
            Return False
        End If

        '署名数取得
        certData.SigunatureNum = GetEtaxSignatureCount(FileName)

        ' Setting the path raises txtDataFile_TextChanged, which reads the IDs stored by
        ' CheckUserID, so this must follow that check. The same path again raises no TextChanged
        ' event, so the handler is called for it.
        If txtDataFile.Text = FileName Then txtDataFile_TextChanged(txtDataFile, EventArgs.Empty)
        txtDataFile.Text = FileName

        '編集用フォルダコピー
        Dim sDestFolderPath As String = getPath.GetTempEditFileFolderPath()

        'フォルダが存在しなければ
        If Not Directory.Exists(sDestFolderPath) Then
            '作成する
            Directory.CreateDirectory(sDestFolderPath)
        End If

        '編集ファイルのフルパスを作成
        Dim sDestPath As String = sDestFolderPath + "\" + certData.TetsuzukiID + ".XTX"

        'テンポラリフォルダにコピー
        File.Copy(FileName, sDestPath, True)

        'コピーしたパスを格納しておく
        certData.XTXFilePath = sDestPath

        'OK
        Return True

    End Function

    ''' <summary>
    ''' XML文法の妥当性チェック
    ''' </summary>
    ''' <param name="xtxFilePath">xtxファイルパス</param>
    Private Function CheckXMLStructure(ByVal xtxFilePath As String) As DssXMLData


        ' Every rejection returns Nothing. Load and parse exceptions are logged in the Catch
        ' instead of being thrown.
        Dim retValue As DssXMLData = Nothing
        Try
            'ルートタグ取得
            Dim xmlDocument As New XmlDocument
            Dim xmlRoot As XmlElement

            '外部エンティティを解決しない
            xmlDocument.XmlResolver = Nothing

            'ファイルより読み込み
            xmlDocument.Load(xtxFilePath)

            'ルートタグを取得
            xmlRoot = xmlDocument.DocumentElement

            'ルートタグがXTX規定のものと不一致ならnull
            If Not xmlRoot.Name.Equals(RootTag) Then
                ' The document element must be named DATA exactly, with case counted.
                Return retValue
            End If

            '下層タグが１つもなければ
            If xmlRoot.ChildNodes.Count < 1 Then
                ' A DATA element with no children is rejected.
                Return Nothing
            End If
            'タグの階層チェック。
            '１つ目のタグは手続ID、２つ目の手続ＩＤ以降は署名情報以外は不許可
            If Not CheckTetudukiID(xmlRoot.ChildNodes(0)) Then
                ' The first child must pass CheckTetudukiID, which also sets certData.TetsuzukiID.
                ' Every later child must be a dsig:Signature element. For example, children
                ' ABC001, dsig:Signature, dsig:Signature pass, while a second procedure element
                ' after the first fails.
                Return retValue
            End If

            For i As Integer = 1 To xmlRoot.ChildNodes.Count - 1
                If Not xmlRoot.ChildNodes(i).Name.Equals(SignTag) Then
                    Return retValue
                End If
            Next

            '内容チェック
            '内容部分を取得

            'Xpathクエリ作成
            Dim xpath As String = RootTag + "\" + certData.TetsuzukiID + "\" + ContTag

            Dim data As DssXMLData
            ' The path is backslash-separated for GetXMLNodeInfo rather than real XPath, for
            ' example DATA\ABC001\CONTENTS. The file is loaded a second time inside that call.
            data = GetXMLNodeInfo(xtxFilePath, xpath)

            'ノードが取得できなかったらnull
            If data.XML_Element Is Nothing Then
                ' An unset XML_Element means no CONTENTS element sits directly under the procedure
                ' element.
                Return retValue
            End If

            'ＩＴタグがなければnull
            Dim itNode As XmlNode = Nothing
            '内容が１つもなければ
            If data.XML_Element.ChildNodes.Count < 1 Then
                Return retValue
            End If

            ' CONTENTS must have a direct child named IT. The first match ends the search.
            For i As Integer = 0 To data.XML_Element.ChildNodes.Count - 1
                'ITタグがあればbreak
                If data.XML_Element.ChildNodes(i).Name = ITTag Then
                    itNode = data.XML_Element.ChildNodes(i)
                    Exit For
                End If
            Next

            'ITタグがなければエラー
            If itNode Is Nothing Then
                Return retValue
            End If

            'OK
            Return data

        Catch ex As Exception
            ' The failure falls through to the final Return Nothing after being logged.
            Logger.PutLog("XML文法エラー：[" & ex.Message & "]")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 手続ID検証
    ''' </summary>
    ''' <returns>検証OKであればTrue</returns>
    ''' <remarks>手続ID定義ファイルが存在する場合、手続き名をセット</remarks>
    Private Function CheckTetudukiID(ByVal SearchNode As XmlNode) As Boolean

        Dim objReader As TextFieldParser = Nothing

        Try

            '様式制限が無効で手続き定義ファイルが存在しなければ手続き名、手続きＩＤは無しでプロパティにセットして終了
            If Not iniData.yoshikiLimit = "Y" AndAlso Not File.Exists(getPath.GetTetudukiFilePath()) Then
                'OK
                certData.TetsuzukiID = SearchNode.Name
                ' With the form limit off and no procedure CSV, any element name is accepted as
                ' the procedure ID, with an empty name.
                certData.TetsuzukiName = String.Empty
                Return True
            End If

            '定義ファイル実ファイル存在(case Ｙ)
            'ファイル内容読込
            objReader = New TextFieldParser(getPath.GetTetudukiFilePath(), System.Text.Encoding.GetEncoding("Shift-JIS"))

            ' The procedure CSV is read as Shift-JIS and split on commas. Column 0 is compared
            ' exactly with the element name, and column 1, when present, is the display name.
            objReader.Delimiters = New String() {","}

            ' Both fields are reset first, so a failed lookup leaves TetsuzukiID empty rather than
            ' holding the previous file's value.
            certData.TetsuzukiID = String.Empty
            certData.TetsuzukiName = String.Empty

            Do While Not objReader.EndOfData
                'セパレータで分割したデータを配列に格納
                Dim currentRecord() As String = objReader.ReadFields()
                'データの最初数字10桁（手続id）が条件に一致している場合
                If currentRecord(0).Equals(SearchNode.Name) Then
                    certData.TetsuzukiID = SearchNode.Name
                    ' A row that holds only the ID gives an empty procedure name.
                    If currentRecord.Count < 2 Then
                        certData.TetsuzukiName = String.Empty
                        Exit Do
                    End If

                    '手続き名インスタンス変数に格納
                    certData.TetsuzukiName = currentRecord(1)

                    Exit Do
                End If
            Loop

            '様式制限が有効で手続きIDが見つからなければ
            If iniData.yoshikiLimit = "Y" Then
                ' With the limit on, an ID absent from the CSV rejects the file. With it off, the
                ' element name becomes the ID whether listed or not, and the name stays empty when
                ' no row matched.
                If String.IsNullOrEmpty(certData.TetsuzukiID) Then
                    Return False
                End If
            Else
                '様式制限が無効なら、手続きＩＤは必ずここで見つかり、その値が代入されている
                certData.TetsuzukiID = SearchNode.Name
            End If


            Return True

        Catch ex As Exception
            ' Read errors, such as a row the parser cannot split, are shown as ID_000 and reject
            ' the file. Finally closes the parser in both cases.
            Dim oDialog As New DssMessageDialog
            oDialog.ShowMessage("ID_000", ex.Message, "", "", "")
            Return False

        Finally
            If objReader IsNot Nothing Then
                objReader.Close()
            End If
        End Try

    End Function


    ''' <summary>
    ''' 様式ＩＤリスト検証
    ''' </summary>
    ''' <returns>有効な範囲内にサブタグが有る箇所が多い場合Trueを返す</returns>
    Private Function CheckYoshikiID(ByVal NodeList As XmlNodeList) As Boolean
        '戻り値初期値
        Dim retValue As Boolean = False
        ' Counts the CONTENTS children that were accepted only through the procedure's own section
        ' of the form CSV.
        Dim outTetudukiCount As Integer = 0
        Dim objReader As TextFieldParser = Nothing

        Try
            '様式定義ファイル内容のリストを格納するコレクション
            Dim alList As New ArrayList

            '定義ファイル実ファイル存在(case Ｙ)
            objReader = New TextFieldParser(getPath.GetYoshikiFilePath(), System.Text.Encoding.GetEncoding("Shift-JIS"))

            ' Only column 0 of each row is kept. This gives a flat list in which entries like
            ' [CONTENTS] or [ABC001] open sections and the entries after them are allowed tag
            ' names.
            objReader.Delimiters = New String() {","}

            '定義ファイルの内容をコレクションに格納する
            Do While Not objReader.EndOfData
                '読み込み対象ファイルからの行を１行ずつ取り込み、１レコードのデータ（行をカンマで分割した各要素）を配列に格納
                Dim currentRow() As String = objReader.ReadFields()

                alList.Add(currentRow(0))

            Loop

            'Array Listから配列に変換
            Dim curList() As String = CType(alList.ToArray(System.Type.GetType("System.String")), String())

            '子ノードが存在すれば
            If NodeList.Count >= 1 Then
                'XML内のＩＴタグ配下のデータリストを取得
                For i As Integer = 0 To NodeList.Count - 1
                    ' Each CONTENTS child must be listed under [CONTENTS] or under [<procedure
                    ' ID>]. The first child listed in neither section rejects the file.
                    If SearchTag(ContTag, NodeList(i).Name, curList) = False Then
                        If SearchTag(certData.TetsuzukiID, NodeList(i).Name, curList) = False Then
                            Return retValue
                        Else
                            ' Children found under [CONTENTS] are not counted here, only those
                            ' found through the procedure section.
                            outTetudukiCount += 1
                        End If
                    End If
                Next
            End If

            'No_Deleteの検索処理は行わない。
            If outTetudukiCount >= 1 Then retValue = True

            ' True needs at least one child matched through the procedure section. For example,
            ' children IT and X, with IT under [CONTENTS] and X under [ABC001], give a count of 1
            ' and pass. Children that all sit under [CONTENTS] give 0 and fail.
            Return retValue

        Catch ex As Exception
            ' Any error, including a missing form CSV, rejects the file, and Finally still closes
            ' the parser.
            Return retValue
        Finally
            If objReader IsNot Nothing Then
                objReader.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' 対象セクション内にタグが存在すればTrueを返す
    ''' </summary>
    ''' <param name="Section">対象セクション</param>
    ''' <param name="Tag">検索タグ</param>
    ''' <param name="List">区分リスト</param>
    ''' <returns>タグが見つかればTrue</returns>
    Private Function SearchTag(ByVal Section As String, _
                               ByVal Tag As String, _
                               ByVal List() As String) As Boolean

        ' retValue starts as False, which is the result when no matching section header exists.
        Dim retValue As Boolean

        'セクション（階層の浅い[]で囲われた文字列）を見つけたら、それが目的のセクションかをまず判断し
        '目的のセクションであればそこから[]に囲われていない"線区分行"に階層の深い検索対象タグが記載されていれば
        'Trueを返す
        'セクションが無ければFalseを返す

        For i As Integer = 0 To List.Count - 1

            'セクションが見つかったら
            If List(i).Equals("[" + Section + "]") Then

                'セクション内を１行ずつ見ていき
                For j As Integer = i + 1 To List.Count - 1

                    '対象のタグが見つかればTrueを返す
                    If List(j).Equals(Tag) Then
                        ' Inside the section, the first exact match returns True and the next
                        ' header returns False. For the list [CONTENTS], IT, [ABC001], X,
                        ' searching CONTENTS for X stops at [ABC001] and returns False.
                        retValue = True
                        Return retValue
                    ElseIf List(j).StartsWith("[") AndAlso List(j).EndsWith("]") Then
                        '関係ないセクションに入ってしまったら
                        'Falseを返す
                        retValue = False
                        Return retValue
                    End If

                Next

            End If

        Next

        Return retValue

    End Function

    ''' <summary>
    ''' ユーザーIDチェック
    ''' </summary>
    ''' <returns>チェックOKならTrue</returns>
    Private Function CheckUserID(ByVal XMLData As DssXMLData) As Boolean

        'チェックしながら取得した納税者ID格納用
        Dim nozeishaID As String = ""
        '納税者名格納用
        Dim nozeishaNM As String = ""
        '代理人ID格納用
        Dim dairiID As String = ""

        'IT内にある納税者・代理人タグの検索用
        Dim itNode As XmlNode = Nothing

        Try
            ' Scans the direct children of CONTENTS for the first IT element, as CheckXMLStructure
            ' did.
            For i As Integer = 0 To XMLData.XML_Element.ChildNodes.Count - 1
                'ITタグがあればbreak
                If XMLData.XML_Element.ChildNodes(i).Name = ITTag Then
                    itNode = XMLData.XML_Element.ChildNodes(i)
                    Exit For
                End If
            Next

            'ITタグがなければエラー
            If itNode Is Nothing Then
                Return False
            End If

            'ITタグの子ノードを検証
            If itNode.ChildNodes.Count > 0 Then
                ' Every direct child of IT is scanned without stopping, so for a repeated tag the
                ' last occurrence wins. InnerText also joins the text of any nested elements.
                For i As Integer = 0 To itNode.ChildNodes.Count - 1
                    '納税者識別番号タグを見つけたら
                    If itNode.ChildNodes(i).Name = NozeishaIDTag Then
                        'ユーザーID読込
                        nozeishaID = itNode.ChildNodes(i).InnerText
                    End If
                    '納税者名タグを見つけたら
                    If itNode.ChildNodes(i).Name = NozeishaNMTag Then
                        '納税者名読込
                        nozeishaNM = itNode.ChildNodes(i).InnerText
                    End If
                    '代理人識別番号タグを見つけたら
                    If itNode.ChildNodes(i).Name = DairiIDTag Then
                        'ユーザーID読込
                        dairiID = itNode.ChildNodes(i).InnerText
                    End If


                Next
            Else
                Return False
            End If

            '内部に納税者の番号が存在しないならFalse（代理人識別番号がダラダラ設定されること前提）
            If String.IsNullOrEmpty(nozeishaID) Then
                ' Only the taxpayer ID is required. A missing name or representative ID is stored
                ' as an empty string.
                Return False
            End If

            '最後の納税者識別番号を格納している
            certData.NozeishaID = nozeishaID
            '納税者名格納
            certData.NozeishaName = nozeishaNM
            '代理人識別番号格納
            certData.ZeirishiID = dairiID

            Return True
        Catch ex As Exception
            ' Any exception rejects the file and leaves certData unchanged, since the assignments
            ' come after every step that can fail.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 署名数取得
    ''' </summary>
    ''' <returns>署名数</returns>
    Private Function GetEtaxSignatureCount(ByVal XmlFilePath As String) As Integer
        Dim count As Integer = 0
        ' A path without a backslash makes GetXMLNodeInfo return every DATA element in document
        ' order. Only the direct dsig:Signature children of the first one are counted, so a
        ' procedure element followed by two signatures gives 2. Load errors from GetXMLNodeInfo
        ' reach the caller.
        Dim data As DssXMLData = GetXMLNodeInfo(XmlFilePath, RootTag)

        If Not data Is Nothing AndAlso data.XML_LoadSaveFlg AndAlso data.XML_NodeList.Count > 0 AndAlso _
            data.XML_NodeList(0).ChildNodes.Count > 0 Then

            For i As Integer = 0 To data.XML_NodeList(0).ChildNodes.Count - 1
                If data.XML_NodeList(0).ChildNodes(i).Name = SignTag Then
                    count += 1
                End If

            Next

        End If

        Return count

    End Function

    ''' <summary>
    ''' XML ドキュメントからノード情報を取得する。
    ''' </summary>
    ''' <param name="ArgXmlPath">XML ドキュメントのパス</param>
    ''' <param name="ArgTagPath">タグ階層パス</param>
    ''' <returns>ノード情報が格納された DssXMLData を返す</returns>
    Private Function GetXMLNodeInfo(ByVal ArgXmlPath As String, ByVal ArgTagPath As String) As DssXMLData
        Dim sXmlDoc As New XmlDocument
        Dim xTagNodes As XmlNode
        Dim sResultXMLData As New DssXMLData

        Dim iTagSplit As Integer  '/の位置

        Try
            ' XML_LoadSaveFlg stays False when a backslash path finds no matching node. It is True
            ' whenever a single-name lookup completes.
            sResultXMLData.XML_LoadSaveFlg = False  ' ロード失敗時、成功時でセットされる

            ' 外部エンティティを解決しない
            sXmlDoc.XmlResolver = Nothing

            sXmlDoc.Load(ArgXmlPath)

            ' タグパスの末尾に "\" があればそれを取り除く
            If ArgTagPath.EndsWith("\") = True Then
                ' Strips one trailing backslash, so DATA\ABC001\ becomes DATA\ABC001 before
                ' splitting.
                ArgTagPath = Mid(ArgTagPath, 1, Len(ArgTagPath) - 1)
            End If

            ' / の位置を検索
            iTagSplit = InStr(ArgTagPath, "\", CompareMethod.Binary)
            ' With a backslash, the first segment is matched anywhere in the document, and the
            ' rest is walked from each match through SearchNode. For DATA\ABC001\CONTENTS,
            ' iTagSplit is 5, the first segment is DATA, and SearchNode receives ABC001\CONTENTS.
            If iTagSplit > 0 Then
                ' / があった場合,再帰的にノードの検索実行
                For Each xTagNodes In sXmlDoc.GetElementsByTagName(Mid(ArgTagPath, 1, iTagSplit - 1))
                    ' The first DATA element whose remaining path resolves returns with the flag
                    ' set. Later DATA elements are not examined.
                    If SearchNode(xTagNodes, Mid(ArgTagPath, iTagSplit + 1, Len(ArgTagPath) - iTagSplit), sResultXMLData) = True Then
                        sResultXMLData.XML_LoadSaveFlg = True
                        Return sResultXMLData
                    End If
                Next
            Else
                ' / がない場合、そのタグ名を検索
                sResultXMLData.XML_NodeList = sXmlDoc.GetElementsByTagName(ArgTagPath)
                ' Without a backslash, every element of that name is returned in XML_NodeList and
                ' XML_Element stays unset.
                sResultXMLData.XML_LoadSaveFlg = True
            End If

            Return sResultXMLData

        Catch ex As Exception
            ' Load and lookup errors are rethrown to the caller, so GetEtaxSignatureCount and
            ' CheckXMLStructure see them.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 指定した xmlノード内を検索する
    ''' </summary>
    ''' <param name="ArgXmlNode">ルートとなる xmlノード</param>
    ''' <param name="ArgTagPath">検索するタグのパス</param>
    ''' <returns>検索が成功したなら True を返す</returns>
    Private Function SearchNode(ByVal ArgXmlNode As XmlNode, ByVal ArgTagPath As String, ByRef Data As DssXMLData) As Boolean
        Dim xTagNodes As XmlNode
        Dim sTagName, sNextPath As String
        Dim iTagSplit As Integer
        Dim bRtn As Boolean = False

        Try
            ' Splits off the first segment. For ABC001\CONTENTS, iTagSplit is 7, sTagName is
            ' ABC001, and the remaining path is CONTENTS.
            iTagSplit = InStr(ArgTagPath, "\", CompareMethod.Binary)
            If iTagSplit > 0 Then
                sTagName = Mid(ArgTagPath, 1, iTagSplit - 1)
            Else
                sTagName = ArgTagPath
            End If

            ' Only direct children are compared. An intermediate match recurses while the loop
            ' keeps going, so bRtn ends as the result for the last matching sibling. A match on
            ' the final segment returns True at once.
            If ArgXmlNode.HasChildNodes = True Then
                For Each xTagNodes In ArgXmlNode.ChildNodes
                    If xTagNodes.Name = sTagName Then
                        If iTagSplit > 0 Then
                            sNextPath = Mid(ArgTagPath, iTagSplit + 1, Len(ArgTagPath) - iTagSplit)
                            bRtn = SearchNode(xTagNodes, sNextPath, Data)
                        Else
                            ' Data is ByRef, so the caller's result object receives the found
                            ' element in XML_Element.
                            Data.XML_Element = CType(xTagNodes, XmlElement)
                            Return True
                        End If
                    End If

                Next
            End If

            Return bRtn

        Catch ex As Exception
            ' Exceptions pass up unchanged through the recursion to GetXMLNodeInfo.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' ＸＴＸファイル送信
    ''' </summary>
    ''' <returns>送信成功ならTrue</returns>
    Private Function SendXTXFile(ByVal SaveFolder As String) As Boolean

        Try

            'フォルダが存在しなければ作成
            If Not Directory.Exists(SaveFolder) Then
                ' The per-user result folder is created when needed, before it is handed to
                ' etaxCom.SetData.
                Directory.CreateDirectory(SaveFolder)
            End If

            ' The form is disabled with a wait cursor during the call, and Finally restores both
            ' on success and failure.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            'ｅ－ｔａｘ通信
            'ＸＴＸ処理
            If Not etaxCom.SetData(certData.XTXFilePath, SaveFolder, certData.NozeishaID) Then
                '例外投げてキャッチで処理
                Throw New DssException("送信エラーが発生しました。")
            End If
            ' A False return from SetData is turned into a DssException, so the one ID_018 dialog
            ' reports both a refusal and a thrown error.
            Return True

        Catch ex As Exception

            Dim oDialog As New DssMessageDialog
            oDialog.ShowMessage("ID_018", ex.Message, "", "", "")

            Return False
        Finally
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try

    End Function

    ''' <summary>
    ''' ＸＴＸ情報を初期化する
    ''' </summary>
    Private Sub InitializeSetting()
        'XTXファイル
        txtDataFile.Text = ""
        'XTX内納税者名表示
        lblNozeisha2.Text = ""
        'XTX内手続き名表示
        lblTetsuzuki2.Text = ""
        '署名数表示
        lblSignature2.Text = ""
        '格納情報クリア
        certData.Clear()
        '利用者識別番号クリア
        txtUserIDNumber.AutoCompleteCustomSource.Clear()
        '送信ボタン使用不可
        btnSend.Enabled = False
        '署名ボタン使用不可
        btnSignature.Enabled = False
    End Sub

    ''' <summary>
    ''' e-taxシステムよりログアウト
    ''' </summary>
    ''' <returns>成功すればTrue</returns>
    Private Function Logout() As Boolean

        ' Not being logged in counts as a successful logout.
        If Not etaxCom.IsLogin Then
            Return True
        Else

            Try
                'ログアウト
                etaxCom.Logout()

                ' The login flag and CLCComm are reset only after etaxCom.Logout returns. If it
                ' throws, both keep their values and False is returned.
                etaxCom.IsLogin = False

                'オブジェクト破棄
                etaxCom.CLCComm = Nothing

                'Tempフォルダ内のファイルを一旦削除
                Try
                    ' Files directly in the temp folder are then deleted. Errors there are
                    ' swallowed so they never turn a completed logout into a failure.
                    Dim files As String() = Directory.GetFiles(getPath.GetTempFolderPath())
                    For Each sFile In files
                        File.Delete(sFile)
                    Next
                Catch ex As Exception

                End Try
                Return True
            Catch ex As Exception
                Return False
            End Try

        End If

    End Function

    ''' <summary>
    ''' ログアウト処理
    ''' </summary>
    Private Function LogoutCheck() As Boolean
        'OK
        LogoutCheck = True
        'ログイン中なのに、ログイン時に入力したユーザIDと今回入力されているユーザIDが異なっている場合で
        'なおかつログイン時のユーザIDがnullでなければ
        If etaxCom.IsLogin AndAlso Not loginData.UserIDNumber = txtUserIDNumber.Text AndAlso Not String.IsNullOrEmpty(loginData.UserIDNumber) Then

            Dim oDialog As New DssMessageDialog
            Dim dr As DialogResult

            ' This applies when logged in with a recorded ID that differs from the typed one.
            ' ID_009 shows both IDs. OK logs out without checking the result, so the caller then
            ' finds IsLogin False and logs in again, while Cancel returns False. Every other case
            ' returns the True assigned to the function name.
            dr = oDialog.ShowMessage("ID_009", loginData.UserIDNumber, txtUserIDNumber.Text, "", "")

            'OKボタン押下ならログアウト処理
            If dr = System.Windows.Forms.DialogResult.OK Then
                'ログアウト
                Logout()
            Else
                'キャンセルならイベントから抜ける
                Return False
            End If

        End If

    End Function

    ''' <summary>
    ''' ヘルプファイルパス取得
    ''' </summary>
    ''' <returns>成功すればTrue</returns>
    Private Function DisplayHelp() As Boolean

        'ローカル設定ファイルのパスを格納
        Dim globalSettingPath As String = getPath.GetGlobalSettingINIPath

        'ターゲットファイル・イニシャライズ情報取得OK
        Dim isHelpDisplayed As Boolean = False

        Try

            'ファイル無しなら初期位置情報は無し
            If Not File.Exists(globalSettingPath) Then

                ' The help target is read from the global INI, not the local one. A missing file
                ' means no help and a False result.
                Return isHelpDisplayed

            End If

            'ローカル設定ファイル存在
            'キー"main"の情報が取得できなければ
            If GetINIFileData(globalSettingPath, HelpSectionName, HelpURIKey, helpPath) = False Then
                ' The value of key main in section HELP is read into the helpPath field. A missing
                ' or empty value returns False.
                Return isHelpDisplayed
            End If

            'オンラインヘルプファイルパスに飛ぶ（読込み元がURIでも解釈してくれた）
            CommonUtil.OpenWithDefaultProgram(helpPath)
            ' Success means only that opening the path or URI did not throw. Any exception returns
            ' False, which leads btnHelp_Click to show ID_022.
            isHelpDisplayed = True

            Return isHelpDisplayed

        Catch ex As Exception
            Return isHelpDisplayed
        End Try

    End Function
#End Region

End Class

' Shows e-Tax messages stored as INI-style text files and lets the user view, re-fetch, print and
' download documents for them. In receipt mode (JUSHIN) the list comes from the user's msg folder
' after GetEtaxMessage downloads new messages. In immediate mode (SOKUJI) it comes from the res
' folder and the mode selector is locked. Entering a row runs SetMsgBoxDetail, which fills the
' detail grid and rebuilds listMsgData, the item list that PrintMessageBox passes through
' SetOutput to a CoReports form. MsgMode must be set before the form loads, and infoFilepath, set
' on row entry, is the file the two download buttons act on.
Imports System.IO
Imports CoReportsU
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

''' <summary>
''' メッセージボックス表示フォーム
''' </summary>
''' <remarks></remarks>
Public Class frmDssMessageBox

#Region "クラス定数"
    ''' <summary>
    ''' Value stored in the restriction image cell. SetEtaxMsgBoxList sets it only for files without
    ''' a メール詳細 section, and CellEnter treats any non-Nothing value as not browsable.
    ''' </summary>
    Private Enum ImageCellValue
        ViewRestriction = 1     ' 表示制限の旗
    End Enum

    ''' <summary>
    ''' Chooses which list the form opens with and defaults to SOKUJI. Load reads it, so it must be
    ''' set through MsgMode before the form is shown. SetEtaxResBoxList also stops after one row
    ''' when it is SOKUJI.
    ''' </summary>
    Public Enum MSG_MODE
        JUSHIN = 0  'メイン画面から呼ばれた時のモード
        SOKUJI = 1  '申請完了画面から呼ばれた時のモード
    End Enum
#End Region

#Region "Iniモジュール"
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Private Shared Function GetPrivateProfileString(ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As System.Text.StringBuilder, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer
    End Function

    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Private Shared Function WritePrivateProfileString(ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpReturnedString As String, _
            ByVal lpFileName As String) As Integer
    End Function

    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetPrivateProfileSectionNames(ByVal lpszReturnBuffer As String, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer
    End Function
#End Region

#Region "変数の宣言"
    '要素

    Private loginData As DssLoginData = AppMain.MainForm.loginData
    ''' <summary>
    ''' Field initializers run in declaration order, so this relies on loginData above being
    ''' assigned first. Both read AppMain.MainForm when the form is constructed, so the main form
    ''' must already exist.
    ''' </summary>
    Private etaxCom As DssEtaxCommunication = loginData.EtaxCmmInstance
    Private getPath As New DssGetPath
    ''' <summary>
    ''' Records whether the receipt-only columns are currently shown. It starts True, so the first
    ''' switch to immediate mode hides them and later calls change Visible only when the mode really
    ''' changes.
    ''' </summary>
    Private isShowJusinColumn As Boolean = True     '受信結果～納税者の列を表示するか？
    ''' <summary>
    ''' Set only in Load's JUSHIN branch. In SOKUJI mode it stays Nothing, which is why the selector
    ''' group is disabled there.
    ''' </summary>
    Private msgBoxFolderPath As String              'msg_○○フォルダパス
    Private resBoxFolderPath As String              'res_○○フォルダパス
    ''' <summary>
    ''' Path of the row last entered, set by CellEnter. The notice and certificate buttons read it
    ''' and check that the file still exists.
    ''' </summary>
    Private infoFilepath As String                  '選択されたデータパス
    Private listMsgData As DssMessageDataList
    ''' <summary>
    ''' corDraw and corForm hold COM objects that PrintMessageBox creates for each print and
    ''' releases in its Finally. Disposed releases corForm if it is still held.
    ''' </summary>
    Private corDraw As CrDraw
    Private corForm As CrForm

    ' 列のインデックス
    Const Index_VIEW_RESTRICTION As Integer = 0     ' 表示制限
    ''' <summary>
    ''' Column positions in dgvMessageList, counting the image column that Load inserts at 0. Both
    ''' list builders, the detail code and the button code address cells by these indexes.
    ''' </summary>
    Const Index_UNREAD_FLG As Integer = 1           ' 未読フラグ
    Const Index_ACCEPT_STATUS As Integer = 2        ' 受信結果
    Const Index_USER_ID As Integer = 3              ' 利用者識別番号
    Const Index_USER_NAME As Integer = 4            ' 納税者名
    Const Index_PROCEDURE_NAME As Integer = 5       ' 手続名
    Const Index_ACCEPT_DATE As Integer = 6          ' 受付日時
    Const Index_ACCEPT_NO As Integer = 7            ' 受付番号
    Const Index_STORE_DATE As Integer = 8           ' メール発行日時
    ''' <summary>
    ''' Every handler reads the file path column back to find the message file behind a row.
    ''' </summary>
    Const Index_FILE_PATH As Integer = 9           ' ファイルパス

    'COR
    'メッセージ一覧用
    Const MsgListSection As String = "メッセージボックス一覧"
    ''' <summary>
    ''' Keys read from the メッセージボックス一覧 section of each message file. SetMsgBoxDetail also writes "既"
    ''' back under the unread flag key.
    ''' </summary>
    Const MailNumberKey As String = "内容_メール通番"
    Const UnReadFlgKey As String = "内容_未読フラグ"
    Const StoreDateKey As String = "内容_格納日時"
    Const AcceptStatusKey As String = "内容_受信結果"
    Const AcceptDateKey As String = "内容_受付日時"
    Const AcceptNoKey As String = "内容_受付番号"
    Const ProcedureNameKey As String = "内容_手続き名"
    Const UserNameKey As String = "内容_納税者等名"

    'メール詳細用
    Const MailInfoSection As String = "メール詳細"
    ''' <summary>
    ''' Prefixes of numbered keys in メール詳細, with the number right after the prefix, e.g.
    ''' メール詳細_詳細編集項目_見出し_3. GetFileIni and GetKeyNum accept it in half- or full-width digits.
    ''' </summary>
    Const MailInfoMidashiKey As String = "メール詳細_詳細編集項目_見出し_"
    Const MailInfoNaiyoKey As String = "メール詳細_詳細編集項目_内容_"

    '即時通知用
    Const SokujiSection As String = "即時通知"
    ''' <summary>
    ''' Numbered caption/content pairs of the 即時通知 section. A caption key and a content key with the
    ''' same number belong together.
    ''' </summary>
    Const SokujiCaptionKey As String = "項目見出し_"
    Const SokujiContentKey As String = "項目内容_"

    '即時通知制限事項（使用中）
    Const SokujiDateKey As String = "受付日時"
    ''' <summary>
    ''' Caption texts compared with the trimmed 項目見出し_n values in SetEtaxResBoxList, to find which
    ''' 項目内容_n fills the date and number columns.
    ''' </summary>
    Const SokujiNumberKey As String = "受付番号"

    'その他　
    Const SubTitleKey As String = "サブタイトル"
    ''' <summary>
    ''' サブタイトル may appear unnumbered or as サブタイトル1, サブタイトル2 and so on. SetMsgBoxDetail chooses which
    ''' form to read from GetKeyNum's result.
    ''' </summary>
    Const TitleKey As String = "タイトル"
    'レイアウト
    Const CORMsgBoxLayerName As String = "B"				'メッセージボックス用レイヤー
    ''' <summary>
    ''' Only the layer that matches the current mode is printed and made active. PrintMessageBox
    ''' sets all other layers invisible at print.
    ''' </summary>
    Const CORResBoxLayerName As String = "A"				'すべてレイヤー
    'アイテム名
    Const CORItemNameTitle As String = "Title"			    '帳票タイトル項目をセットするアイテム名
    Const CORItemNameSubTitle As String = "SubTitle"		'サブタイトル項目をセットするアイテム名
    ''' <summary>
    ''' SubTitle1 to SubTitle3 receive the first three numbered subtitles. Later subtitles appear
    ''' only in txtMessage.
    ''' </summary>
    Const CORItemNameSubTitle1 As String = "SubTitle1"		'サブタイトル項目をセットするアイテム名
    Const CORItemNameSubTitle2 As String = "SubTitle2"		'サブタイトル項目をセットするアイテム名
    Const CORItemNameSubTitle3 As String = "SubTitle3"		'サブタイトル項目をセットするアイテム名
    Const CORItemNameMidashi As String = "Midashi"		    '見出し項目をセットするアイテム名
    Const CORItemNameNaiyo As String = "Naiyo"			    '内容項目をセットするアイテム名
    Const CORItemNameFooter1 As String = "footer1"			'フッター項目をセットするアイテム名
    Const CORItemNameFooter2 As String = "footer2"			'フッター項目をセットするアイテム名
    ''' <summary>
    ''' SetOutput prepends this to every listMsgData key only when the receipt option is selected.
    ''' Immediate-mode keys are used as they are.
    ''' </summary>
    Const CORDetailItemHeader As String = "e-"              'アイテム名の頭に必ずつくもの
    ''' <summary>
    ''' Row line objects are numbered per print row from 1 to CORMeisaiMaxRow. ClmnLine objects go
    ''' one further, to CORMeisaiMaxRow + 1.
    ''' </summary>
    Const CORItemNameClmnLine As String = "ClmnLine"           '列の線
    Const CORItemNameRowLeftLine As String = "RowLeftLine"          '行の左側の線
    Const CORItemNameRowCenterLine As String = "RowCenterLine"      '行の中央の線
    Const CORItemNameRowRightLine As String = "RowRightLine"         '行の右側の線
    ''' <summary>
    ''' Number of detail rows the printed form holds. Content that would go past row 22 stays in the
    ''' screen grid but is not added to listMsgData.
    ''' </summary>
    Const CORMeisaiMaxRow As Integer = 22       '詳細欄の全行の長さ
    ''' <summary>
    ''' Byte budget passed to CommonUtil.MidB for each printed detail line. Longer content is split
    ''' over several print rows by SetMsgBoxDetail.
    ''' </summary>
    Const CORMaxLineByte As Integer = 156

    'メッセージ作成モード
    Private m_MsgMode As MSG_MODE = MSG_MODE.SOKUJI
#End Region


#Region "プロパティ"

    ''' <summary>
    ''' メッセージ作成モードプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MsgMode() As MSG_MODE
        Get
            Return m_MsgMode
        End Get
        Set(ByVal value As MSG_MODE)
            ' Takes effect only if set before Load runs, because Load is the only place that
            ' branches on it.
            m_MsgMode = value
        End Set
    End Property
#End Region


#Region "フォームロードイベント"

    ''' <summary>
    ''' フォームロードイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmDssMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters here. The image column goes in first so the Index_ constants match the
        ' grid, and each folder is created before the radio button can trigger a list build. The
        ' form stays disabled while e-Tax is contacted, and any failure ends in an ID_010 dialog.
        Try

            '表示制限旗の列を追加
            dgvMessageList.Columns.Insert(Index_VIEW_RESTRICTION, New DataGridViewBelviRixImageColumn)

            'CoReports関連の初期化
            corDraw = Nothing
            ' Both COM holders start empty, so PrintMessageBox creates a new CrDrawClass on the
            ' first print.
            corForm = Nothing

            'リスト用のオブジェクトの初期化
            listMsgData = New DssMessageDataList

            ' The res folder is created in both modes, so Directory.GetFiles in SetEtaxResBoxList
            ' never meets a missing folder when immediate mode is shown.
            resBoxFolderPath = getPath.GetResBoxFolderPath(loginData.UserIDNumber)
            If Not System.IO.Directory.Exists(resBoxFolderPath) Then
                System.IO.Directory.CreateDirectory(resBoxFolderPath)
            End If

            '受信通知を表示
            If m_MsgMode = MSG_MODE.JUSHIN Then

                ' Created before the radio button below is checked, because checking it can run
                ' SetEtaxMsgBoxList, which lists this folder.
                msgBoxFolderPath = getPath.GetMSGBoxFolderPath(loginData.UserIDNumber)
                If Not System.IO.Directory.Exists(msgBoxFolderPath) Then
                    System.IO.Directory.CreateDirectory(msgBoxFolderPath)
                End If
                ' When this changes the checked state, optMessageJushin_CheckedChanged builds the
                ' list from files already on disk, before any download.
                optMessageJushin.Checked = True
            Else

                '即時通知を表示
                optMessageSokuji.Checked = True
                ' Locks the mode switch, because the receipt list needs msgBoxFolderPath and this
                ' branch never sets it.
                gpbMessageSelect.Enabled = False
            End If

            'eTaxにログインしている場合ログイン利用者IDという所にデータを表示
            If etaxCom.IsLogin Then
                ' Shows the user ID and enables logout only when a session exists. SetButton and
                ' GetEtaxMessage also check IsLogin before any network call.
                tslLoginInfo.Text = "ログイン中："
                tslLoginInfo.Text += loginData.UserIDNumber
                btnLogout.Enabled = True
            Else
                tslLoginInfo.Text = ""
            End If

            Me.Cursor = Cursors.WaitCursor
            ' Disabling the form blocks input while the e-Tax call runs. The outer Finally
            ' re-enables it however the call ends.
            Me.Enabled = False

            ' GetEtaxMessage contacts e-Tax only when the receipt option is selected and a session
            ' exists. Otherwise it does nothing.
            Try
                '現在（受信通知表示なら自動受信が実行される）
                GetEtaxMessage(False)
            Catch ex As Exception
                ' In demo mode the first failure is rethrown at once. Otherwise up to three
                ' re-login attempts follow.
                If Not etaxCom.DemoFlg Then
                    Dim RetryTimes As Integer = 3
                    Dim i As Integer
                    ' Each attempt waits 2 seconds and logs in again. On success it waits again
                    ' and retries the fetch. An exception inside an attempt is swallowed and a
                    ' False login moves on, so the loop continues either way.
                    For i = 1 To RetryTimes
                        Try
                            '再ログイン機能有効時のみ、通信再試行
                            System.Threading.Thread.Sleep(2000)
                            If RetryEtaxLogin() Then
                                System.Threading.Thread.Sleep(2000)
                                GetEtaxMessage(False)
                                Exit For
                            End If
                        Catch ext As Exception
                            'do nothing
                        End Try
                    Next
                    ' Exit For leaves i between 1 and 3. Only when all three attempts fall through
                    ' does the loop end with i = 4, and then the first error is rethrown to the
                    ' outer handler.
                    If i > RetryTimes Then
                        '再試行に失敗した場合、通信未実行
                        Throw ex
                    End If
                Else
                    Throw ex
                End If
            End Try

            '受信結果と既読は新規作成時の値が2つとも一緒なのでどちらか片方を変える
            If dgvMessageList.RowCount >= 1 Then
                ' Only the grid cell changes here. The file's flag is written by SetMsgBoxDetail.
                If dgvMessageList.Item(Index_UNREAD_FLG, 0).Value.Equals("未") Then
                    ' Only a first row whose file said "未" is changed. Immediate-mode rows hold ""
                    ' and are left alone.
                    dgvMessageList.Item(Index_UNREAD_FLG, 0).Value = "既"
                End If
            End If

        Catch ex As Exception
            Dim msgDlg As New DssMessageDialog
            ' Every failure, including one rethrown after the retries, is reported as ID_010 with
            ' the exception text.
            msgDlg.ShowMessage("ID_010", ex.Message, "", "", "")
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "再受信ボタンイベント"
    ''' <summary>
    ''' 再受信ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSaiJusin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaiJusin.Click
        ' 受信結果一覧の再表示
        If optMessageJushin.Checked Then
            ' The body runs only in receipt mode. In immediate mode
            ' optMessageSokuji_CheckedChanged has already disabled the button.
            Try
                Me.Cursor = Cursors.WaitCursor
                Me.Enabled = False

                'ｅ－Ｔａｘから最新の情報を取得し、
                GetEtaxMessage(True)
                ' Rebuilds from disk even when GetEtaxMessage reported an error without throwing,
                ' so the grid always shows the folder's current files.
                SetEtaxMsgBoxList()
                If dgvMessageList.Rows.Count >= 1 Then
                    ' Shows the newest row's detail. SetMsgBoxDetail also writes "既" into that
                    ' file if it was unread.
                    SetMsgBoxDetail(dgvMessageList.Item(Index_FILE_PATH, 0).Value.ToString)
                Else
                    ' With no rows, the detail grid would otherwise keep the previous message's
                    ' lines.
                    dgvMessageInfo.Rows.Clear()
                End If

            Catch ex As Exception
                Dim msgDlg As New DssMessageDialog
                msgDlg.ShowMessage("ID_010", ex.Message, "", "", "")
            Finally
                Me.Enabled = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub
#End Region

#Region "通知書取得ボタンイベント"
    ''' <summary>
    ''' 通知書取得ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnTsuchisho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTsuchisho.Click
        Try
            ' infoFilepath comes from the last CellEnter. It is empty if no row was entered and
            ' can point to a file removed since.
            Dim tFilePath As String = infoFilepath

            ' Or evaluates both sides, so File.Exists also runs on an empty path. It returns False
            ' there, and either case shows ID_016.
            If String.IsNullOrEmpty(Trim(tFilePath)) = True Or System.IO.File.Exists(tFilePath) = False Then
                Dim msgDlg As New DssMessageDialog
                msgDlg.ShowMessage("ID_016", "", "", "", "")
                Return
            End If

            ' The list section's mail number identifies the message to e-Tax and names the saved
            ' file. For example, number 123 gives T_123.XML in the msg folder.
            Dim strMailNo As String = GetIni(MsgListSection, MailNumberKey, "", tFilePath)
            Dim strSaveFilename As String = "T_" & strMailNo & ".XML"
            Dim strSaveFilePath As String = msgBoxFolderPath & "\" & strSaveFilename
            ' The inner Try only restores the cursor and enabled state in Finally. Its Catch
            ' rethrows so the outer handler shows ID_000.
            Try

                Me.Cursor = Cursors.WaitCursor
                Me.Enabled = False

                '通知の取得処理
                If etaxCom.RecieveRiyoTsuchi(strMailNo, strSaveFilePath, False) = False Or File.Exists(strSaveFilePath) = False Then
                    ' Failure means either a False return or no file at the save path. Both show
                    ' ID_016, and the Return still runs Finally.
                    Dim msgDlg As New DssMessageDialog
                    msgDlg.ShowMessage("ID_016", "", "", "", "")
                    Return
                End If

                'テンポラリフォルダへコピーする。
                Dim strCopy As String = getPath.GetTempFolderPath
                ' The file is opened from a copy in the temp folder, which Logout later empties.
                ' Any old copy with the same name is deleted first.
                strCopy = strCopy & "\" & strSaveFilename
                If System.IO.File.Exists(strCopy) Then
                    System.IO.File.Delete(strCopy)
                End If
                '戻り値を保存したファイルを、テンポラリに上書きコピー。
                System.IO.File.Copy(strSaveFilePath, strCopy, True)
                '標準で指定されているソフトで取得する。　　　'テンポラリ内に作成されたファイルを開く
                CommonUtil.OpenWithDefaultProgram(strCopy)
            Catch ex As Exception
                ' Rethrown to the outer Catch, which shows ID_000. Finally here re-enables the
                ' form first.
                Throw ex
            Finally
                Me.Enabled = True
                Me.Cursor = Cursors.Default
            End Try
        Catch ex As Exception
            Dim msgDlg As New DssMessageDialog
            msgDlg.ShowMessage("ID_000", ex.Message, "", "", "")
        End Try
    End Sub
#End Region

#Region "申請等証明書取得ボタンイベント"
    ''' <summary>
    ''' 申請等証明書取得ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnShinSeisyo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShinSeisyo.Click
        Try

            Dim tFilePath As String = infoFilepath

            ' Same path check as the notice button, with ID_017 as the message.
            If String.IsNullOrEmpty(Trim(tFilePath)) = True Or System.IO.File.Exists(tFilePath) = False Then
                Dim msgDlg As New DssMessageDialog
                msgDlg.ShowMessage("ID_017", "", "", "", "")
                Return
            End If

            '申請等証明書取得

            Dim sfd As SaveFileDialog = New SaveFileDialog
            '初期フォルダを設定。　フォルダがない場合　新規作成
            Dim strFolderPath As String = getPath.GetDatalibFolderPath(loginData.UserIDNumber)
            ' The data library folder is created if absent so the save dialog can open in it.
            If Not System.IO.Directory.Exists(strFolderPath) Then
                System.IO.Directory.CreateDirectory(strFolderPath)
            End If
            sfd.InitialDirectory = strFolderPath
            ' The suggested name is 電子申請等証明書 followed by the message's acceptance number and .xml.
            ' An empty number leaves just the prefix.
            sfd.FileName = "電子申請等証明書" & GetIni(MsgListSection, AcceptNoKey, "", tFilePath) + ".xml"
            sfd.Filter = "電子申請等証明書ファイル (*.xml)|*.xml"
            sfd.DefaultExt = ".xml"
            sfd.FilterIndex = 2      'デフォルトの表示(2番目)
            sfd.Title = "保存"

            ' Cancelling returns before anything is downloaded.
            If sfd.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Return
            End If

            Dim strMailNo As String = GetIni(MsgListSection, MailNumberKey, "", infoFilepath)
            ' The certificate is saved as K_ plus the mail number in the msg folder, next to the
            ' T_ files from the notice button.
            Dim strSaveFilename As String = "K_" & strMailNo & ".XML"
            Dim strSaveFilePath As String = msgBoxFolderPath & "\" & strSaveFilename
            Try

                Me.Cursor = Cursors.WaitCursor
                Me.Enabled = False

                ' Called here with a real path and False. SetButton calls the same method with
                ' Nothing and True and enables this button only when that returns True.
                If etaxCom.ReceiveShinseiCert(strMailNo, strSaveFilePath, False) = False Or File.Exists(strSaveFilePath) = False Then
                    Dim msgDlg As New DssMessageDialog
                    msgDlg.ShowMessage("ID_017", "", "", "", "")
                    Return
                End If

                '保存
                File.Copy(strSaveFilePath, sfd.FileName, True)

                'テンポラリフォルダへコピー
                Dim strCopy As String = getPath.GetTempFolderPath
                ' After the copy to the user's chosen file, a second copy goes to the temp folder
                ' and is opened from there.
                strCopy = strCopy & "\" & strSaveFilename
                If System.IO.File.Exists(strCopy) Then
                    System.IO.File.Delete(strCopy)
                End If
                '  上書きコピー
                System.IO.File.Copy(strSaveFilePath, strCopy, True)

                '取得
                CommonUtil.OpenWithDefaultProgram(strCopy)
            Catch ex As Exception
                ' As in btnTsuchisho_Click, the exception is rethrown and the outer Catch shows
                ' ID_000 after Finally runs.
                Throw ex
            Finally
                Me.Cursor = Cursors.Default
                Me.Enabled = True
            End Try
        Catch ex As Exception
            Dim msgDlg As New DssMessageDialog
            msgDlg.ShowMessage("ID_000", ex.Message, "", "", "")
        End Try
    End Sub
#End Region

#Region "ログアウトボタンイベント"
    ''' <summary>
    ''' ログアウトボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        Dim msgDlg As New DssMessageDialog
        ' Only OK on the ID_008 confirmation logs out.
        If msgDlg.ShowMessage("ID_008", "", "", "", "") = Windows.Forms.DialogResult.OK Then
            Logout()
            ' The network buttons are disabled whatever Logout returned. A failed logout has
            ' already shown its own ID_010 dialog. Printing and the list stay usable.
            btnSaiJusin.Enabled = False
            btnTsuchisho.Enabled = False
            btnShinSeisyo.Enabled = False
            btnLogout.Enabled = False
            tslLoginInfo.Text = ""
        End If
    End Sub

#End Region

#Region "閉じるボタンイベント"
    ''' <summary>
    ''' 閉じるボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "受信通知ラジオボタンイベント"

    ''' <summary>
    ''' 受信通知ラジオボタンイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub optMessageJushin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMessageJushin.CheckedChanged
        ' CheckedChanged fires on both radio buttons when the choice changes, so each handler acts
        ' only for the button that became checked.
        If optMessageJushin.Checked Then
            SetEtaxMsgBoxList()
            SetMsgListColumns()
            ' Re-receive needs an e-Tax session. Without one, the button keeps its current state.
            If etaxCom.IsLogin Then
                btnSaiJusin.Enabled = True
            End If
            ' With no rows CellEnter never fires, so the previous detail, subtitle text and print
            ' button are reset here.
            If dgvMessageList.Rows.Count < 1 Then
                dgvMessageInfo.Rows.Clear()
                txtMessage.Clear()
                btnPrint.Enabled = False
            End If
        End If
    End Sub
#End Region

#Region "即時通知ラジオボタンイベント"

    ''' <summary>
    ''' 即時通知ラジオボタンイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub optMessageSokuji_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMessageSokuji.CheckedChanged
        If optMessageSokuji.Checked Then
            ' Lists the res folder. In SOKUJI mode SetEtaxResBoxList adds only the highest-named
            ' file.
            SetEtaxResBoxList()
            SetMsgListColumns()
            '再受信は無効
            btnSaiJusin.Enabled = False
            If dgvMessageList.Rows.Count < 1 Then
                dgvMessageInfo.Rows.Clear()
                txtMessage.Clear()
                btnPrint.Enabled = False
            End If
        End If
    End Sub

#End Region

#Region "データグリッドセルクリックイベント"
    ''' <summary>
    ''' 一覧のセル選択イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvMessageList_CellEnter(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
            Handles dgvMessageList.CellEnter
        ' CellEnter fires for each cell entered, including when rows are added or the selection
        ' moves, so the detail and buttons follow the current row.
        Try
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            ' Read from the current cell's row. The empty check also covers rows with no file
            ' path.
            infoFilepath = dgv.Item(Index_FILE_PATH, dgv.CurrentCell.RowIndex).Value.ToString
            If (String.IsNullOrEmpty(infoFilepath)) Then
                Exit Sub
            End If
            'ファイルパスをセットし、詳細を表示
            SetMsgBoxDetail(infoFilepath)

            ' A flag in the image cell means the file had no メール詳細 section. Immediate-mode rows
            ' never get one, so they always count as browsable.
            Dim isBrowsable As Boolean
            If dgv.Item(Index_VIEW_RESTRICTION, e.RowIndex).Value Is Nothing Then
                isBrowsable = True
            Else
                isBrowsable = False
            End If
            ' SetButton may query e-Tax to decide whether the download buttons can be enabled.
            SetButton(infoFilepath, isBrowsable)

            If (optMessageJushin.Checked) Then
                ' Updates only the grid. SetMsgBoxDetail above has already written the flag to the
                ' file.
                dgv.Item(Index_UNREAD_FLG, dgv.CurrentCell.RowIndex).Value = "既"
            End If
        Catch ex As Exception
            Dim msgDlg As New DssMessageDialog
            msgDlg.ShowMessage("ID_000", ex.Message, "", "", "")
        End Try
    End Sub
#End Region

#Region "印刷ボタンクリックイベント"
    ''' <summary>
    ''' Prints the current message. The dialog picks the printer and PrintMessageBox returns a
    ''' CoReports code. Code 0 gives ID_023; any other code or an exception gives ID_024 with
    ''' GetCORMessage's text or the exception message.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim dialog As PrintDialog = New PrintDialog
        Dim printDoc As PrintDocument = New PrintDocument
        Dim retCode As Integer
        Dim msgDlg As New DssMessageDialog
        dialog.UseEXDialog = True
        ' printDoc itself is never printed. Only PrinterSettings.PrinterName is passed on to
        ' CoReports.
        dialog.Document = printDoc

        If (dialog.ShowDialog = Windows.Forms.DialogResult.OK) Then

            Try
                retCode = PrintMessageBox(dialog.PrinterSettings.PrinterName)
                If retCode = 0 Then
                    msgDlg.ShowMessage("ID_023", GetCORMessage(retCode), "", "", "")
                Else
                    msgDlg.ShowMessage("ID_024", GetCORMessage(retCode), "", "", "")
                End If
            Catch ex As Exception
                msgDlg.ShowMessage("ID_024", ex.Message, "", "", "")
            End Try

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Releases a CoReports form object that a print left behind. PrintMessageBox normally releases
    ''' both COM objects itself.
    ''' </summary>
    Private Sub frmDssMessageBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not corForm Is Nothing Then
            If Marshal.IsComObject(corForm) Then Marshal.ReleaseComObject(corForm)
            corForm = Nothing
        End If
    End Sub

#Region "メッセージ取得"
    ''' <summary>
    ''' e-Taxからメッセージを取得し、一覧を表示する
    ''' </summary>
    ''' <param name="msgFlg"></param>
    ''' <remarks></remarks>
    Private Sub GetEtaxMessage(ByVal msgFlg As Boolean)
        ' msgFlg is passed unchanged to GetMsgList: False from Load, True from the re-receive
        ' button. Nothing happens unless receipt mode is selected and a session exists.
        Try
            If optMessageJushin.Checked AndAlso etaxCom.IsLogin Then
                ' The error branch runs only when GetMsgList returns False and ErrCode is not
                ' constOK. A False return with an OK code is treated as success and the list is
                ' refreshed.
                If Not etaxCom.GetMsgList(msgBoxFolderPath, msgFlg, 0, loginData.UserIDNumber) AndAlso etaxCom.ErrCode <> DssEtaxCommunication.constOK Then
                    Dim msgDlg As New DssMessageDialog
                    ' For ErrCodes other than 2 and 3, when IsEtsuranKahiTaioModule is False, the
                    ' fixed CLCommunication.dll text is shown instead of ErrMessage.
                    If etaxCom.ErrCode <> 2 AndAlso etaxCom.ErrCode <> 3 AndAlso Not etaxCom.IsEtsuranKahiTaioModule Then
                        msgDlg.ShowMessage("ID_010", "電子申告送受信モジュール（CLCommunication.dll）が最新でないため、エラーが発生しました。" & vbCrLf & "電子申告送受信モジュールを最新にしてから、再度、受信通知を取得してください。", "", "", "")
                    Else
                        msgDlg.ShowMessage("ID_010", etaxCom.ErrMessage, "", "", "")
                    End If
                Else
                    SetEtaxMsgBoxList()
                    SetMsgListColumns()
                End If
            End If
        Catch ex As Exception
            ' Rethrown so Load's retry logic and the button handlers' dialogs see the failure.
            Throw ex
        End Try
    End Sub
#End Region

#Region "一覧の表示"
    ''' <summary>
    ''' 受信通知の一覧を表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEtaxMsgBoxList()
        ' Builds one row per *.txt file in the msg folder, highest name first. Each cell is read
        ' from the file's list section, and a missing key gives "".
        Try
            dgvMessageList.SuspendLayout()
            dgvMessageList.Rows.Clear()
            Dim files As String() = System.IO.Directory.GetFiles(msgBoxFolderPath, "*.txt")
            If files Is Nothing Then
                Return
            End If
            ' SortMsgList orders the paths by name, descending.
            files = SortMsgList(files)
            For i As Integer = 0 To files.Length - 1
                ' Section names are read once per file to decide the restriction flag below.
                Dim sectionNames As List(Of String) = GetSectionNames(files(i))
                Dim row As New DataGridViewRow
                row.CreateCells(dgvMessageList)
                With row
                    '詳細がない場合は表示制限
                    If Not sectionNames.Any(Function(name) name = MailInfoSection) Then
                        ' Files without a メール詳細 section get the flag, which later disables
                        ' printing and the download buttons for that row.
                        .Cells(Index_VIEW_RESTRICTION).Value = ImageCellValue.ViewRestriction
                    End If
                    .Cells(Index_UNREAD_FLG).Value = GetIni(MsgListSection, UnReadFlgKey, "", files(i))
                    .Cells(Index_ACCEPT_STATUS).Value = GetIni(MsgListSection, AcceptStatusKey, "", files(i))
                    ' The user ID cell always shows the logged-in user and is not read from the
                    ' file.
                    .Cells(Index_USER_ID).Value = loginData.UserIDNumber
                    .Cells(Index_USER_NAME).Value = GetIni(MsgListSection, UserNameKey, "", files(i))
                    .Cells(Index_PROCEDURE_NAME).Value = GetIni(MsgListSection, ProcedureNameKey, "", files(i))
                    .Cells(Index_ACCEPT_DATE).Value = GetIni(MsgListSection, AcceptDateKey, "", files(i))
                    .Cells(Index_ACCEPT_NO).Value = GetIni(MsgListSection, AcceptNoKey, "", files(i))
                    .Cells(Index_STORE_DATE).Value = GetIni(MsgListSection, StoreDateKey, "", files(i))
                    ' The full path is kept in the grid so the selection handlers can reopen the
                    ' file.
                    .Cells(Index_FILE_PATH).Value = files(i)
                End With
                dgvMessageList.Rows.Add(row)
            Next
            dgvMessageList.ResumeLayout()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 即時通知の一覧を表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEtaxResBoxList()
        Try
            ' Builds rows from the res folder's *.TXT files. Only user ID, acceptance date,
            ' acceptance number and file path are filled; the receipt-only cells are set to "".
            dgvMessageList.Rows.Clear()
            Dim files As String() = System.IO.Directory.GetFiles(resBoxFolderPath, "*.TXT")
            If files Is Nothing Then
                Return
            End If
            ' SortMsgList reorders the passed array in place, so files is in descending order from
            ' here on.
            SortMsgList(files)
            Dim keyName As String
            For i As Integer = 0 To files.Length - 1
                Dim row As New DataGridViewRow
                row.CreateCells(dgvMessageList)
                With row
                    .Cells(Index_UNREAD_FLG).Value = ""
                    .Cells(Index_ACCEPT_STATUS).Value = ""
                    .Cells(Index_USER_ID).Value = loginData.UserIDNumber
                    .Cells(Index_USER_NAME).Value = ""
                    .Cells(Index_PROCEDURE_NAME).Value = ""
                    ' Scans every numbered caption up to the highest one found. For example,
                    ' 項目見出し_2=受付番号 makes 項目内容_2 the acceptance number. A file without captions
                    ' gives -1 and the loop is skipped.
                    For j As Integer = 0 To GetKeyNum(files(i), SokujiCaptionKey)
                        keyName = SokujiCaptionKey & j.ToString
                        Select Case Trim(GetIni(SokujiSection, keyName, "", files(i)))
                            Case SokujiDateKey
                                keyName = SokujiContentKey & j.ToString
                                .Cells(Index_ACCEPT_DATE).Value = GetIni(SokujiSection, keyName, "", files(i))
                            Case SokujiNumberKey
                                keyName = SokujiContentKey & j.ToString
                                .Cells(Index_ACCEPT_NO).Value = GetIni(SokujiSection, keyName, "", files(i))
                        End Select
                    Next
                    .Cells(Index_STORE_DATE).Value = ""
                    .Cells(Index_FILE_PATH).Value = files(i)
                End With
                dgvMessageList.Rows.Add(row)
                '即時通知モードでは最新の1件のみ表示
                If MsgMode = MSG_MODE.SOKUJI Then
                    ' After the descending sort, the row just added comes from the highest-named
                    ' file. With SOKUJI the list is that single row, while in JUSHIN mode
                    ' switching to this option lists every file.
                    Return
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ファイルパスを降順に並べ替える
    ''' </summary>
    ''' <param name="MsgBoxFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SortMsgList(ByVal MsgBoxFilePath As String()) As String()
        ' Exchange sort in place, descending by VB's < on the full paths; since all paths share
        ' one folder, the file names decide. For example, M_001.txt, M_003.txt, M_002.txt become
        ' 003, 002, 001. Arrays with 0 or 1 entries come back unchanged.
        If MsgBoxFilePath.Length < 2 Then
            Return MsgBoxFilePath
        End If
        Dim tmpPath As String
        For i As Integer = 0 To MsgBoxFilePath.Length - 2
            For j As Integer = i + 1 To MsgBoxFilePath.Length - 1
                If MsgBoxFilePath(i) < MsgBoxFilePath(j) Then
                    tmpPath = MsgBoxFilePath(i)
                    MsgBoxFilePath(i) = MsgBoxFilePath(j)
                    MsgBoxFilePath(j) = tmpPath
                End If
            Next
        Next
        Return MsgBoxFilePath
    End Function
#End Region

#Region "ボタン・列の設定"
    ''' <summary>
    ''' 選択されたメッセージに応じてボタンの有効・無効を設定する
    ''' </summary>
    ''' <param name="Filepath"></param>
    ''' <param name="isBrowsable"></param>
    ''' <remarks></remarks>
    Private Sub SetButton(ByVal Filepath As String, ByVal isBrowsable As Boolean)
        ' Both download buttons start disabled and are enabled only after e-Tax confirms
        ' availability, so a row change never carries them over from the previous message.
        btnTsuchisho.Enabled = False
        btnShinSeisyo.Enabled = False
        If optMessageJushin.Checked Then
            ' Restricted receipt rows get no printing and no downloads. Immediate-mode rows always
            ' allow printing.
            If isBrowsable Then
                If etaxCom.IsLogin Then
                    Try
                        ' e-Tax is queried only when IsEtsuranOK is True. Otherwise the download
                        ' buttons stay disabled but printing is still allowed.
                        If IsEtsuranOK() Then
                            Me.Enabled = False
                            Me.Cursor = Cursors.WaitCursor
                            Dim strMailNo As String = GetIni(MsgListSection, MailNumberKey, "", Filepath)
                            ' Without a mail number there is nothing to query, so both buttons
                            ' stay disabled.
                            If Not String.IsNullOrEmpty(strMailNo) Then
                                ' Called with Nothing as the path and True as the last argument.
                                ' The Boolean result alone decides whether its button is enabled.
                                If etaxCom.RecieveRiyoTsuchi(strMailNo, Nothing, True) Then
                                    btnTsuchisho.Enabled = True
                                End If
                                If etaxCom.ReceiveShinseiCert(strMailNo, Nothing, True) Then
                                    btnShinSeisyo.Enabled = True
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' A failed query shows ID_000 but still falls through to enable printing
                        ' below.
                        Call New DssMessageDialog().ShowMessage("ID_000", ex.Message, "", "", "")
                    Finally
                        Me.Cursor = Cursors.Default
                        Me.Enabled = True
                    End Try
                End If
                btnPrint.Enabled = True
            Else
                btnPrint.Enabled = False
            End If
        Else
            btnPrint.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' 表示モードに応じて一覧の列の表示・非表示を切り替える
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetMsgListColumns()
        ' Receipt mode shows the six receipt-only columns and immediate mode hides them. User ID,
        ' acceptance date and acceptance number are never touched here.
        Try
            If optMessageJushin.Checked Then
                If Not isShowJusinColumn Then
                    dgvMessageList.Columns(Index_VIEW_RESTRICTION).Visible = True
                    dgvMessageList.Columns(Index_UNREAD_FLG).Visible = True
                    dgvMessageList.Columns(Index_ACCEPT_STATUS).Visible = True
                    dgvMessageList.Columns(Index_USER_NAME).Visible = True
                    dgvMessageList.Columns(Index_PROCEDURE_NAME).Visible = True
                    dgvMessageList.Columns(Index_STORE_DATE).Visible = True
                    isShowJusinColumn = True
                End If
            ElseIf isShowJusinColumn Then
                dgvMessageList.Columns(Index_VIEW_RESTRICTION).Visible = False
                dgvMessageList.Columns(Index_UNREAD_FLG).Visible = False
                dgvMessageList.Columns(Index_ACCEPT_STATUS).Visible = False
                dgvMessageList.Columns(Index_USER_NAME).Visible = False
                dgvMessageList.Columns(Index_PROCEDURE_NAME).Visible = False
                dgvMessageList.Columns(Index_STORE_DATE).Visible = False
                isShowJusinColumn = False
            End If
        Catch ex As Exception
            Dim msgDlg As New DssMessageDialog
            msgDlg.ShowMessage("ID_000", ex.Message, "", "", "")
        End Try
    End Sub
#End Region

#Region "詳細の表示"
    ''' <summary>
    ''' 選択されたメッセージの詳細を表示する
    ''' </summary>
    ''' <param name="ArgMsgBoxFilePath"></param>
    ''' <remarks></remarks>
    Private Sub SetMsgBoxDetail(ByVal ArgMsgBoxFilePath As String)
        ' Clears and refills the detail grid and listMsgData from one message file. Receipt mode
        ' reads the メール詳細 pairs and marks the file read; immediate mode reads the 即時通知 pairs. Each
        ' pair becomes one grid row, and its content is split into print rows of CORMaxLineByte
        ' bytes, up to CORMeisaiMaxRow rows, with caption, line and subtitle items added for
        ' printing.
        Dim i As Integer
        Dim keyCount As Integer
        Dim captionKey As String
        Dim contentKey As String
        Dim section As String
        Dim subTitle As String = ""
        Dim subTitleAll As String = ""
        Dim addRows As Integer
        Dim rowNo As Integer
        Try
            ' Clearing first means an early exit below leaves an empty detail grid.
            If dgvMessageInfo.RowCount <> 0 Then
                dgvMessageInfo.Rows.Clear()
            End If
            If Trim(ArgMsgBoxFilePath) = "" Then
                Exit Sub
            End If
            ' Dir returns "" for a missing file. Err.Clear drops any error Dir left behind.
            If Dir(ArgMsgBoxFilePath, FileAttribute.Normal) = "" Then
                Err.Clear()
                Exit Sub
            End If
            ' listMsgData is rebuilt on every selection, so a print always uses the detail shown
            ' last.
            listMsgData.Clear()
            If optMessageJushin.Checked Then
                section = MailInfoSection
                captionKey = MailInfoMidashiKey
                contentKey = MailInfoNaiyoKey
                ' Receipt mode counts caption keys and immediate mode counts content keys. Either
                ' way, -1 means there are no pairs and the loop below adds no rows.
                keyCount = GetKeyNum(ArgMsgBoxFilePath, captionKey)
                '未読の場合は既読にする
                If GetIni(MsgListSection, UnReadFlgKey, "", ArgMsgBoxFilePath) = "未" Then
                    ' The read flag is saved to the file here. The callers update the grid cell
                    ' separately.
                    SetIni(MsgListSection, UnReadFlgKey, "既", ArgMsgBoxFilePath)
                End If
            Else
                section = SokujiSection
                captionKey = SokujiCaptionKey
                contentKey = SokujiContentKey
                keyCount = GetKeyNum(ArgMsgBoxFilePath, contentKey)
            End If
            addRows = 0
            Dim contents As String
            Dim lineText As String
            Dim startByte As Integer
            For i = 0 To keyCount
                Dim row As New DataGridViewRow
                row.CreateCells(dgvMessageInfo)
                With row
                    ' Values come through GetFileIni, so keys numbered in full-width digits are
                    ' also found.
                    .Cells(0).Value = GetFileIni(section, captionKey, i.ToString, "", ArgMsgBoxFilePath)
                    .Cells(1).Value = GetFileIni(section, contentKey, i.ToString, "", ArgMsgBoxFilePath)
                    ' rowNo is the last print row used so far, and addRows counts rows taken
                    ' beyond one per pair. Example: pair 0 with 200 bytes of content uses rows 1
                    ' and 2 and leaves addRows at 1, so pair 1 starts at rowNo = 1 + 1 = 2 and
                    ' prints on row 3.
                    rowNo = i + addRows
                    ' A pair that starts past the last print row still gets a grid row but adds
                    ' nothing to listMsgData.
                    If rowNo < CORMeisaiMaxRow Then
                        contents = .Cells(1).Value.ToString.Trim
                        startByte = 1
                        Do
                            ' CommonUtil.MidB gets a byte start and CORMaxLineByte. startByte then
                            ' moves on by the Shift-JIS byte count of each piece, so the pieces
                            ' follow one another, and an empty piece ends the pair.
                            lineText = CommonUtil.MidB(contents, startByte, CORMaxLineByte)
                            If lineText.Length = 0 Then
                                ' An empty content still takes one print row that holds only its
                                ' caption. The addRows increment here is cancelled by the
                                ' decrement after the loop, so the pair uses exactly its base row.
                                If startByte = 1 Then
                                    rowNo += 1
                                    addRows += 1
                                    listMsgData.AddItem(CORItemNameMidashi & rowNo.ToString, .Cells(0).Value.ToString)
                                End If
                                Exit Do
                            End If
                            ' Lines that would fall below the last print row are not printed.
                            If rowNo = CORMeisaiMaxRow Then Exit Do
                            rowNo += 1
                            ' Each piece gets its own Naiyo row. Only the first piece carries the
                            ' caption; each continuation row has its ClmnLine item added with
                            ' False.
                            listMsgData.AddItem(CORItemNameNaiyo & rowNo.ToString, lineText)
                            If startByte = 1 Then
                                listMsgData.AddItem(CORItemNameMidashi & rowNo.ToString, .Cells(0).Value.ToString)
                            Else
                                listMsgData.AddItem(CORItemNameClmnLine & rowNo.ToString, False)
                            End If
                            startByte += System.Text.Encoding.GetEncoding("Shift-JIS").GetByteCount(lineText)
                            addRows += 1
                        Loop
                        ' Takes back one row, because rowNo = i + addRows already counts one row
                        ' per pair.
                        addRows -= 1
                    End If
                End With
                dgvMessageInfo.Rows.Add(row)
            Next
            '使用しない行の線を非表示
            For lineNo As Integer = rowNo + 1 To CORMeisaiMaxRow
                ' Each print row after the last used one gets its three row lines, and the column
                ' line numbered one higher, added with False. With no pairs at all rowNo is still
                ' 0, so rows 1 to 22 are all marked.
                listMsgData.AddItem(CORItemNameRowLeftLine & lineNo.ToString.Replace(" ", ""), False)
                listMsgData.AddItem(CORItemNameRowRightLine & lineNo.ToString.Replace(" ", ""), False)
                listMsgData.AddItem(CORItemNameRowCenterLine & lineNo.ToString.Replace(" ", ""), False)
                listMsgData.AddItem(CORItemNameClmnLine & (lineNo + 1).ToString.Replace(" ", ""), False)
            Next
            txtMessage.Clear()
            ' GetKeyNum returns -1 when no numbered subtitle exists, or when an unnumbered サブタイトル=
            ' line comes before any numbered one. In that case the single unnumbered key is read.
            keyCount = GetKeyNum(ArgMsgBoxFilePath, SubTitleKey)
            If keyCount < 0 Then
                ' "<br />" markers become line breaks in both the text box and the SubTitle item.
                subTitleAll = ConvChar(GetIni(section, SubTitleKey, "", ArgMsgBoxFilePath), "<br />", vbCrLf)
                listMsgData.AddItem(CORItemNameSubTitle, subTitleAll)
            Else
                ' Numbered subtitles start at 1, unlike the detail pairs, which start at 0. All of
                ' them are joined with line breaks into txtMessage, and only the first three
                ' become print items.
                For i = 1 To keyCount
                    subTitle = GetFileIni(section, SubTitleKey, i.ToString, "", ArgMsgBoxFilePath)
                    subTitle = ConvChar(subTitle, "<br />", vbCrLf)
                    If Trim(subTitleAll) = "" Then
                        subTitleAll = subTitle
                    Else
                        subTitleAll = subTitleAll & vbCrLf & subTitle
                    End If
                    Select Case i
                        Case 1
                            listMsgData.AddItem(CORItemNameSubTitle1, subTitle)
                        Case 2
                            listMsgData.AddItem(CORItemNameSubTitle2, subTitle)
                        Case 3
                            listMsgData.AddItem(CORItemNameSubTitle3, subTitle)
                    End Select
                Next
            End If
            txtMessage.Text = subTitleAll
        Catch ex As Exception
            Dim msgDlg As New DssMessageDialog
            msgDlg.ShowMessage("ID_000", ex.Message, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' 文字列中の指定文字を置き換える
    ''' </summary>
    ''' <param name="ArgChkChar">対象文字列</param>
    ''' <param name="ArgChgChar">置き換える文字</param>
    ''' <param name="ArgConvChar">置き換え後の文字</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvChar(ByVal ArgChkChar As String, ByVal ArgChgChar As String, ByVal ArgConvChar As String) As String
        ' Splits on ArgChgChar and rejoins with ArgConvChar, but a part is not appended while the
        ' result is still blank, so leading separators disappear. For example, "<br />A<br />B"
        ' gives "", then "A", then "A" & vbCrLf & "B". Input without the separator is returned
        ' unchanged.
        Dim part As String
        Dim result As String = ""
        Try
            If InStr(ArgChkChar, ArgChgChar) = 0 Then
                Return ArgChkChar
            End If
            For Each part In Split(ArgChkChar, ArgChgChar)
                If Trim(result) = "" Then
                    result = part
                Else
                    result = result & ArgConvChar & part
                End If
            Next
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "Iniファイル操作"
    ''' <summary>
    ''' 番号付きキーの値を取得する（半角で見つからない場合は全角の番号で取得）
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetFileIni(ByVal ArgSection As String, ByVal ArgKeyName As String, ByVal ArgKeyNum As String, ByVal ArgValue As String, ByVal ArgPath As String) As String
        ' Tries the number as given, e.g. 項目内容_3, and only if that value is blank retries with the
        ' number converted to full-width digits by StrConv with locale 1041. The second lookup's
        ' value is returned as it stands.
        Try
            Dim value As String = ""
            value = GetIni(ArgSection, ArgKeyName & ArgKeyNum, "", ArgPath)
            If Trim(value) = "" Then
                Dim wideKeyNum As String = StrConv(ArgKeyNum, VbStrConv.Wide, 1041)
                value = GetIni(ArgSection, ArgKeyName & wideKeyNum, "", ArgPath)
            End If
            Return value
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes Value under Section and Key in FileName through WritePrivateProfileString and returns
    ''' the API's result, which is nonzero on success.
    ''' </summary>
    Public Shared Function SetIni(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal FileName As String) As Integer
        Return WritePrivateProfileString(Section, Key, Value, FileName)
    End Function

    ''' <summary>
    ''' Reads through GetPrivateProfileString into a 1024-character buffer. A missing key or file
    ''' yields DefaultValue, and longer values are cut to fit the buffer.
    ''' </summary>
    Public Shared Function GetIni(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByVal FileName As String) As String
        Dim sb As New System.Text.StringBuilder(1024)
        GetPrivateProfileString(Section, Key, DefaultValue, sb, sb.Capacity, FileName)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' ファイル内のセクション名の一覧を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetSectionNames(ByVal fileName As String) As List(Of String)
        ' The API writes the section names, separated by null characters, into the preallocated
        ' buffer. Splitting on null and dropping empty parts leaves just the names.
        Dim buffer As New String(ControlChars.NullChar, 1024)
        GetPrivateProfileSectionNames(buffer, buffer.Length, fileName)
        Dim names As String() = buffer.Split(New Char() {ControlChars.NullChar})
        Return names.Where(Function(name) Not String.IsNullOrEmpty(name)).ToList()
    End Function

    ''' <summary>
    ''' Returns the files in DirPath that match FilePattern as an ArrayList. Any failure, such as a
    ''' missing folder, becomes a DssException naming the folder and the pattern.
    ''' </summary>
    Public Function GetFileNames(ByVal DirPath As String, ByVal FilePattern As String) As ArrayList
        Try
            Dim fileList As New ArrayList
            Dim files As String() = Directory.GetFiles(DirPath, FilePattern)
            fileList.AddRange(files)
            files = Nothing
            Return fileList
        Catch ex As Exception
            Throw New DssException("ファイル名リスト取得に失敗しました。( " & DirPath & ", " & FilePattern & " )")
        End Try
    End Function

    ''' <summary>
    ''' 番号付きキーの最大番号を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetKeyNum(ByVal ArgFilePath As String, ByVal ArgKey As String) As Integer
        ' Scans the file line by line, across all sections, for lines that begin with ArgKey, and
        ' returns the highest number written between the key and "=", or -1 if there is none.
        ' Full-width digits are narrowed first. Example: for key 項目見出し_ and the line 項目見出し_12=...,
        ' "=" is at position 9, so numLength = 9 - 7 = 2 and the number read is 12.
        Dim reader As New StreamReader(ArgFilePath, System.Text.Encoding.Default)
        Dim keyNum As String
        Dim maxNum As String = "-1"
        Try
            Dim line As String = reader.ReadLine()
            Do
                If InStr(Mid(line, 1, Len(ArgKey)), ArgKey) <> 0 Then
                    Dim numLength As Integer = InStr(line, "=") - (ArgKey.Length + 1)
                    ' A key followed directly by "=" ends the scan and returns the maximum found
                    ' so far, which is -1 if this is the first match.
                    If numLength = 0 Then
                        Return CInt(maxNum)
                    End If
                    keyNum = StrConv(Mid(line, Len(ArgKey) + 1, numLength), VbStrConv.Narrow, 1041)
                    ' A number whose first character code lies outside 47 to 58 also ends the scan
                    ' with the current maximum.
                    If Asc(keyNum) < 47 Or Asc(keyNum) > 58 Then
                        Return CInt(maxNum)
                    End If
                    If CInt(maxNum) < CInt(keyNum) Then
                        maxNum = keyNum
                    End If
                End If
                line = reader.ReadLine()
            Loop While line IsNot Nothing
            Return CInt(maxNum)
        Catch ex As Exception
            Throw ex
        Finally
            ' The reader is closed in Finally on every path, including the early returns above.
            If reader IsNot Nothing Then
                reader.Close()
            End If
        End Try
    End Function
#End Region

#Region "ログイン・ログアウト"
    ''' <summary>
    ''' e-Taxからログアウトし、テンポラリファイルを削除する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Logout() As Boolean
        ' Returns True when there is no session or the logout succeeds. On failure it shows
        ' ErrMessage and returns False. In both cases the temp folder is emptied and CLCComm is
        ' cleared.
        Dim result As Boolean = False
        If Not etaxCom.IsLogin Then
            result = True
            Return result
        End If
        etaxCom.Logout()
        If etaxCom.ErrCode = DssEtaxCommunication.constOK Then
            etaxCom.IsLogin = False
            result = True
        Else
            Dim msgDlg As New DssMessageDialog
            msgDlg.ShowMessage("ID_010", etaxCom.ErrMessage, "", "", "")
        End If
        Try
            ' Deletes every file in the temp folder, including the copies opened by the download
            ' buttons. A failed delete ends the loop quietly, and the result is still returned.
            For Each tempFile As String In Directory.GetFiles(getPath.GetTempFolderPath)
                File.Delete(tempFile)
            Next
            Return result
        Catch ex As Exception
            Return result
        Finally
            ' Runs after the Return in Try or Catch, so the communication object is dropped on
            ' both paths.
            etaxCom.CLCComm = Nothing
        End Try
    End Function

    ''' <summary>
    ''' e-Taxへ再ログインする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RetryEtaxLogin() As Boolean
        ' Called by Load's retry loop to open a new session with the stored credentials. It needs
        ' a 16-character user ID and a non-empty password. Any old session is logged out with
        ' errors ignored, CLCComm is cleared, and SetMainMenu and then Login must both succeed.
        ' Any exception gives False.
        Dim userId As String = ""
        Dim password As String = ""
        Try
            If loginData.UserIDNumber.Length = 16 AndAlso loginData.Password.Length > 0 Then
                userId = loginData.UserIDNumber
                password = loginData.Password
                Try
                    If etaxCom IsNot Nothing AndAlso etaxCom.IsLogin Then
                        etaxCom.Logout()
                    End If
                Catch ex As Exception
                End Try
                etaxCom.CLCComm = Nothing
                If Not etaxCom.SetMainMenu(userId) Then
                    Return False
                End If
                If Not etaxCom.Login(userId, password) Then
                    etaxCom.IsLogin = False
                    Return False
                End If
                etaxCom.IsLogin = True
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "印刷"
    ''' <summary>
    ''' メッセージを印刷する
    ''' </summary>
    ''' <param name="strPrinterName"></param>
    ''' <returns>CoReportsの戻り値</returns>
    ''' <remarks></remarks>
    Private Function PrintMessageBox(ByVal strPrinterName As String) As Integer
        ' Order matters: Initialize, check for printers, StartPrinter, open the mode's form,
        ' choose its layer, fill it through SetOutput, then PrintOut. Any nonzero CoReports code
        ' is returned at once, and Finally closes and releases both COM objects on every path, so
        ' each print starts from a new CrDrawClass.
        Try
            If corDraw Is Nothing Then
                corDraw = New CrDrawClass
            End If
            Dim retCode As Integer = corDraw.Initialize()
            If retCode <> 0 Then
                Return retCode
            End If
            If corDraw.CrPrinters.Count = 0 Then
                ' With no printers installed it returns -9, which GetCORMessage maps to its
                ' no-printer text.
                Return -9
            End If
            corDraw.Unit = CType(1, CoReportsCoreU.corUnit)
            retCode = corDraw.StartPrinter(strPrinterName, "CRDocument")
            If retCode <> 0 Then
                Return retCode
            End If
            Dim printRet As Integer
            Dim formPath As String
            Dim layerName As String
            If optMessageJushin.Checked Then
                formPath = getPath.GetCorMsgBoxForm
                layerName = CORMsgBoxLayerName
            Else
                formPath = getPath.GetCorResBoxForm
                layerName = CORResBoxLayerName
            End If
            ' Receipt mode uses the msg-box form with layer B, and immediate mode uses the res-box
            ' form with layer A.
            corForm = corDraw.OpenForm(formPath)
            ' ClearAllFields is called on the newly opened form before SetOutput fills it.
            corForm.ClearAllFields()
            ' Exactly the layer named by layerName is printed and made the active layer; every
            ' other layer is set invisible at print.
            For i As Integer = 0 To corForm.CrLayers.Count - 1
                If corForm.CrLayers(i).Name = layerName Then
                    corForm.CrLayers(i).VisibleAtPrint = True
                    corForm.ActiveLayer = corForm.CrLayers(i)
                Else
                    corForm.CrLayers(i).VisibleAtPrint = False
                End If
            Next
            SetOutput()
            printRet = corForm.PrintOut()
            If printRet <> 0 Then
                Return printRet
            End If
        Finally
            If corForm IsNot Nothing Then
                corForm.Close()
            End If
            ' EndPrinter is called only when corDraw's Output is nonzero.
            If corDraw IsNot Nothing AndAlso corDraw.Output <> 0 Then
                corDraw.EndPrinter()
            End If
            If corForm IsNot Nothing Then
                If Marshal.IsComObject(corForm) Then Marshal.ReleaseComObject(corForm)
                corForm = Nothing
            End If
            If corDraw IsNot Nothing Then
                If Marshal.IsComObject(corDraw) Then Marshal.ReleaseComObject(corDraw)
                corDraw = Nothing
            End If
        End Try
        ' Reached, after Finally, only when PrintOut returned 0.
        Return 0
    End Function

    ''' <summary>
    ''' 帳票の各項目に値をセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOutput()
        ' Adds the title item, then copies each listMsgData entry to the form object of the same
        ' name, prefixed by "e-" in receipt mode. Visible is always copied, and Text only when the
        ' value is not empty. Each call adds another Title entry to listMsgData, and
        ' SetMsgBoxDetail clears the list on the next selection.
        Dim msgData As DssMessageData
        Dim itemHeader As String
        If optMessageJushin.Checked Then
            listMsgData.AddItem(CORItemNameTitle, "メール詳細（受信通知）")
            itemHeader = CORDetailItemHeader
            ' In receipt mode, row and column line objects 1 to 22 and ClmnLine23 are hidden on
            ' the form first. After that, only entries in listMsgData change visibility.
            For i As Integer = 1 To CORMeisaiMaxRow
                corForm.CrObjects(CORItemNameClmnLine & i.ToString).Visible = False
                corForm.CrObjects(CORItemNameRowLeftLine & i.ToString).Visible = False
                corForm.CrObjects(CORItemNameRowCenterLine & i.ToString).Visible = False
                corForm.CrObjects(CORItemNameRowRightLine & i.ToString).Visible = False
            Next
            corForm.CrObjects(CORItemNameClmnLine & (CORMeisaiMaxRow + 1).ToString).Visible = False
        Else
            listMsgData.AddItem(CORItemNameTitle, MailInfoSection)
            itemHeader = ""
        End If
        For i As Integer = 0 To listMsgData.Count - 1
            msgData = CType(listMsgData(i), DssMessageData)
            corForm.CrObjects(itemHeader & msgData.Key).Visible = msgData.Visible
            ' Each item's visibility and value are logged through Logger.
            Logger.PutLog("Output Item Key[" & itemHeader & msgData.Key & "] Visible[" & msgData.Visible.ToString & "]")
            If msgData.Value.Length > 0 Then
                corForm.CrObjects(itemHeader & msgData.Key).Text = msgData.Value
                Logger.PutLog("Output Item Key[" & itemHeader & msgData.Key & "] Value[" & msgData.Value & "]")
            End If
        Next
    End Sub

    ''' <summary>
    ''' CoReportsのエラーコードからメッセージを取得する
    ''' </summary>
    ''' <param name="errorCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCORMessage(ByVal errorCode As Integer) As String
        ' Maps CoReports return codes to Japanese texts: 0 means success, and codes -1 to -42 plus
        ' a set of codes from -1000 to -1101 have fixed texts. Any other code returns
        ' Err.Description, which is "" when no VB error is pending.
        Dim message As String
        Select Case errorCode
            Case 0
                message = "正常終了"
            Case -1
                message = "シーオーリポーツドキュメントファイル未オープン"
            Case -2
                message = "シーオーリポーツドキュメントファイルオープン済み"
            Case -3
                message = "シーオーリポーツドキュメントファイルオープンエラー"
            Case -4
                message = "シーオーリポーツドキュメントファイルライトエラー"
            Case -5
                message = "シーオーリポーツドキュメントファイルリードエラー"
            Case -6
                message = "プリンタ開始指定がない"
            Case -7
                message = "プリンタ出力指定済み"
            Case -8
                message = "デバイスコンテキストが有効でない"
            Case -9
                message = "プリンタがインストールされていません"
            Case -10
                message = "指定されたプリンタがない"
            Case -11
                message = "プリンタデバイスコンテキスト作成失敗"
            Case -12
                message = "印刷JOB開始エラー"
            Case -13
                message = "ページ開始処理エラー"
            Case -14
                message = "ページ終了処理エラー"
            Case -15
                message = "印刷JOB終了処理エラー"
            Case -16
                message = "シーオーリポーツドキュメントファイル作成エラー"
            Case -17
                message = "OLE オブジェクトの描画に失敗"
            Case -18
                message = "プリンタ制御が正常に行われなかった"
            Case -19
                message = "プリンタ制御エラー"
            Case -20
                message = "描画オブジェクトの描画に失敗"
            Case -21
                message = "フォームのサイズが印刷可能な範囲内でない"
            Case -22
                message = "用紙登録の権限がない"
            Case -23
                message = "出力先がサポートされていない"
            Case -24
                message = "CSVファイルのセパレータが不正な値"
            Case -25
                message = "CSVファイルのファイル名が指定されていない"
            Case -26
                message = "CSVファイルのデータが空"
            Case -27
                message = "フォームファイルにCSVファイルのデータをセットするフィールドがない"
            Case -28
                message = "フィールド数とCSVファイルのデータ数が一致しない"
            Case -29
                message = "CSVファイルからのデータセット時にデータフィールドでエラーが発生"
            Case -30
                message = "CSVファイルからのデータセット時にバーコードフィールドでエラーが発生"
            Case -31
                message = "CSVファイルからのデータセット時にイメージフィールドでエラーが発生"
            Case -32
                message = "CSVファイルからのデータセット時にテキストフィールドでエラーが発生"
            Case -33
                message = "CSVファイルからのデータセット時にリストフィールドでエラーが発生"
            Case -34
                message = "CSVファイルからのデータセット時にPDF417バーコードフィールドでエラーが発生"
            Case -35
                message = "CSVファイルからのデータセット時にQRコードフィールドでエラーが発生"
            Case -36
                message = "CSVファイルからのデータセット時に「その他」のエラーが発生"
            Case -37
                message = "指定したパスワードが正しくない"
            Case -38
                message = "印刷許可のないドキュメントファイルの印刷を行ないました"
            Case -39
                message = "オプションファイルをオープンせずにファイルのクローズを行ないました"
            Case -40
                message = "オプションファイルをオープンしてクローズするまでの間に再度ファイルのオープンを行ないました"
            Case -41
                message = "オプションのライブラリが正常にレジストリ登録されていない"
            Case -42
                message = "外字ファイルが開けない"
            Case -1000
                message = "何らかの原因でメモリの確保に失敗"
            Case -1001
                message = "何らかの原因でPDFライブラリがロードされない"
            Case -1003
                message = "何らかの原因でPDFライブラリの開始処理が既に行なわれている"
            Case -1004
                message = "何らかの原因でPDFライブラリの開始処理がまだ行なわれていない"
            Case -1008
                message = "何らかの原因でPDFファイルの作成に失敗"
            Case -1009
                message = "何らかのエラーが発生"
            Case -1010
                message = "PDFライブラリで出力するものがない"
            Case -1011
                message = "何らかの原因でPDFファイルの書き込みができない"
            Case -1100
                message = "何らかの原因で画像ファイルがオープンできない"
            Case -1101
                message = "画像ファイルがPDFライブラリで処理できない"
            Case Else
                message = Err.Description
        End Select
        Return message
    End Function
#End Region

#Region "閲覧可否"
    ''' <summary>
    ''' 通知書・証明書の閲覧が可能か判定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsEtsuranOK() As Boolean
        ' True when IsMessageBoxCertAri equals 1, or when the user ID does not start with "1" and
        ' IsZeirishiLogin is False. SetButton queries e-Tax for downloads only when this is True.
        If etaxCom.IsMessageBoxCertAri = 1 OrElse (Not loginData.UserIDNumber.StartsWith("1") AndAlso Not etaxCom.IsZeirishiLogin) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class

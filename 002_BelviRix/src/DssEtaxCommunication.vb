' Runs a screen-by-screen session with the national tax e-filing reception system through one CLC
' communication object. Each public operation creates a named request, sends it, and branches on
' the screen ID the server answers with; SendRequest stores that ID in ScreenID and the next call
' reads it to pick its first step. SendRequest resets ErrCode and ErrMessage, then
' SetServerErrInfo raises them for notice, congestion and logout screens, and CommonMsgProc and
' MaintenanceProc acknowledge the notice and maintenance screens. Logout drops the CLC object and
' only SetMainMenu recreates it, so SetMainMenu must run before the next Login. With DemoFlg set,
' public methods report success without any traffic.
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Every method shares ScreenID, ErrCode, ErrMessage and the cached notice title, so calls on one
''' instance run one after another and each starts from the state the previous call left.
''' </summary>
Public Class DssEtaxCommunication

    ''' <summary>
    ''' Result of the last operation: constOK, 1 when the server demanded a registration screen,
    ''' constDataErr when the server rejected input, constSetErr for registration notices, or
    ''' constServerErr.
    ''' </summary>
    Private m_ErrCode As Integer
    Private m_ErrMessage As String
    ''' <summary>
    ''' The COM session object every request goes through; Logout sets it to Nothing, and only
    ''' SetMainMenu or the CLCComm property gives it a new instance.
    ''' </summary>
    Private m_CLCComm As CLCOMMUNICATIONLib.CLCCommunication
    Private m_HttpStatusCD As Integer
    ''' <summary>
    ''' When True, every public method returns success without contacting the server; SetData still
    ''' renames the send file as if it had been sent.
    ''' </summary>
    Private m_DemoFlg As Boolean
    ''' <summary>
    ''' Title and subtitle of the last 190 notice screen, trimmed, cached by SetServerErrInfo.
    ''' Login, SetShomeisho, SetData, GetMsgList and ChkMessageBoxAuthority read them after
    ''' CommonMsgProc to choose the message, and they keep their value until another 190 screen is
    ''' parsed.
    ''' </summary>
    Private m_scr190Title As String
    Private m_scr190SubTitle As String

    ''' <summary>
    ''' Screen ID the server returned for the most recent send or authority check, such as
    ''' "SU00S020"; it is the only record of where the server session stands.
    ''' </summary>
    Private m_ScreenID As String

    ''' <summary>
    ''' Set by Login only after the server accepts the credentials, and cleared by Logout, by
    ''' maintenance answers and by failures.
    ''' </summary>
    Private m_IsLogin As Boolean = False

    ''' <summary>
    ''' Declared with upper bound -1, so it starts empty; SaveImmediateInfo adds one receipt file
    ''' path per call.
    ''' </summary>
    Private m_ImmediateFiles(-1) As String
    ''' <summary>
    ''' Reset to True at the start of each ReceiveMsg and set to False when reading the browsability
    ''' flag from the mail list throws.
    ''' </summary>
    Private m_EtsuranKahiTaioModule As Boolean = True
    ''' <summary>
    ''' Cleared at the start of Login and set when the after-login screen reports one of the status
    ''' codes listed there.
    ''' </summary>
    Private m_IsZeirishiLogin As Boolean

    ''' <summary>
    ''' Each response field keeps the response captured when that screen was reached; the request
    ''' fields below keep the last request created for the matching action.
    ''' </summary>
    Private m_CLCResponse010 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S010 = Nothing
    Private m_CLCResponse020 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S020 = Nothing
    Private m_CLCResponse030 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S030 = Nothing
    Private m_CLCResponse040 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S040 = Nothing
    Private m_CLCResponse050 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S050 = Nothing
    Private m_CLCResponse070 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S070 = Nothing
    Private m_CLCResponse080 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S080 = Nothing
    Private m_CLCResponse090 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S090 = Nothing
    Private m_CLCResponse100 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S100 = Nothing
    Private m_CLCResponse140 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S140 = Nothing
    Private m_CLCResponse150 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S150 = Nothing
    Private m_CLCResponse160 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S160 = Nothing
    Private m_CLCResponse180 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S180 = Nothing
    Private m_CLCResponse190 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S190 = Nothing
    Private m_CLCResponse200 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S200 = Nothing
    Private m_CLCResponse210 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S210 = Nothing
    Private m_CLCResponse240 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S240 = Nothing
    Private m_CLCResponse250 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S250 = Nothing
    Private m_CLCResponse260 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S260 = Nothing
    Private m_CLCResponse270 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S270 = Nothing
    Private m_CLCResponse280 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S280 = Nothing
    Private m_CLCResponse290 As CLCOMMUNICATIONLib.CLCHttpResponseSU00S290 = Nothing
    Private m_CLCRequest010 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S010 = Nothing
    Private m_CLCRequest020 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S020 = Nothing
    Private m_CLCRequest030 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S030 = Nothing
    Private m_CLCRequest040 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S040 = Nothing
    Private m_CLCRequest050 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S050 = Nothing
    Private m_CLCRequest070 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S070 = Nothing
    Private m_CLCRequest080 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S080 = Nothing
    Private m_CLCRequest090 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S090 = Nothing
    Private m_CLCRequest100 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S100 = Nothing
    Private m_CLCRequest140 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S140 = Nothing
    Private m_CLCRequest150 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S150 = Nothing
    Private m_CLCRequest160 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S160 = Nothing
    Private m_CLCRequest180 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S180 = Nothing
    Private m_CLCRequest190 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S190 = Nothing
    Private m_CLCRequest200 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S200 = Nothing
    Private m_CLCRequest210 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S210 = Nothing
    Private m_CLCRequest240 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S240 = Nothing
    Private m_CLCRequest250 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S250 = Nothing
    Private m_CLCRequest280 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S280 = Nothing
    Private m_CLCRequest290 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S290 = Nothing
    ''' <summary>
    ''' Used only by ChkMessageBoxAuthority for the screens before and at the authority check; like
    ''' the fields above they start as Nothing.
    ''' </summary>
    Private m_CLCRequest760 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S760
    Private m_CLCRequest770 As CLCOMMUNICATIONLib.CLCHttpRequestSU00S770

    ' 画面ID定数
    Public Const ConstScreenID010 As String = "SU00S010"
    ''' <summary>
    ''' The after-login menu screen; most operations start from it and expect to return to it.
    ''' </summary>
    Public Const ConstScreenID020 As String = "SU00S020"
    Public Const ConstScreenID030 As String = "SU00S030"
    Public Const ConstScreenID040 As String = "SU00S040"
    Public Const ConstScreenID050 As String = "SU00S050"
    Public Const ConstScreenID070 As String = "SU00S070"
    Public Const ConstScreenID080 As String = "SU00S080"
    Public Const ConstScreenID090 As String = "SU00S090"
    Public Const ConstScreenID100 As String = "SU00S100"
    Public Const ConstScreenID140 As String = "SU00S140"
    Public Const ConstScreenID150 As String = "SU00S150"
    Public Const ConstScreenID160 As String = "SU00S160"
    ''' <summary>
    ''' Maintenance screen, handled by MaintenanceProc.
    ''' </summary>
    Public Const ConstScreenID180 As String = "SU00S180"
    ''' <summary>
    ''' Notice screen (timeout, authentication error, update check, end notice); SetServerErrInfo
    ''' reads its title and CommonMsgProc acknowledges it.
    ''' </summary>
    Public Const ConstScreenID190 As String = "SU00S190"
    Public Const ConstScreenID200 As String = "SU00S200"
    Public Const ConstScreenID210 As String = "SU00S210"
    Public Const ConstScreenID240 As String = "SU00S240"
    Public Const ConstScreenID250 As String = "SU00S250"
    ''' <summary>
    ''' SetServerErrInfo maps 260 and 270 to congestion and communication failure messages.
    ''' </summary>
    Public Const ConstScreenID260 As String = "SU00S260"
    Public Const ConstScreenID270 As String = "SU00S270"

    ' 情報セクション対応リクエストパラメータセクション定数
    Private Const MSGFILE_PRM_SECT_MSGBOX_LIST As String = "メッセージボックス一覧"
    ''' <summary>
    ''' Section names in the per-mail files ReceiveMsg writes; the detail section's absence marks a
    ''' mail whose details must be fetched again, and SetServerErrInfo also matches this text as a
    ''' notice title.
    ''' </summary>
    Private Const MSGFILE_PRM_SECT_MAIL_DETAIL As String = "メール詳細"

    ''' <summary>
    ''' Key names used both to read indexed values from the list response and as keys in the list
    ''' section of each mail file.
    ''' </summary>
    Private Const ETAX_PRM_NAME_LST_NUM As String = "内容"
    Private Const ETAX_PRM_NAME_LST_MAIL_NO As String = "内容_メール通番"
    Private Const ETAX_PRM_NAME_LST_UNREAD_FLG As String = "内容_未読フラグ"
    Private Const ETAX_PRM_NAME_LST_STORE_DATE As String = "内容_格納日時"
    Private Const ETAX_PRM_NAME_LST_ACCEPT_DATE As String = "内容_受付日時"
    Private Const ETAX_PRM_NAME_LST_ACCEPT_NO As String = "内容_受付番号"
    Private Const ETAX_PRM_NAME_LST_ACCEPT_STATUS As String = "内容_受信結果"
    Private Const ETAX_PRM_NAME_LST_PROCEDURE_NAME As String = "内容_手続き名"
    Private Const ETAX_PRM_NAME_LST_TAXPAYER_NAME As String = "内容_納税者等名"
    Private Const ETAX_PRM_NAME_LST_BROWSABILITY_FLAG As String = "内容_メール詳細閲覧可否フラグ"
    
    ''' <summary>
    ''' Key names read from the mail detail response at index 0 (or at an item index) and written
    ''' under the same names into the detail section.
    ''' </summary>
    Private Const ETAX_PRM_NAME_DTL_DISPLAY_ID As String = "画面ＩＤ"
    Private Const ETAX_PRM_NAME_DTL_TITLE As String = "タイトル"
    Private Const ETAX_PRM_NAME_DTL_SUB_TITLE As String = "サブタイトル"
    ''' <summary>
    ''' Count keys give how many indexed items follow; each item is stored under its key with "_"
    ''' and the index appended, e.g. a count of 2 writes keys ending in _0 and _1.
    ''' </summary>
    Private Const ETAX_PRM_NAME_DTL_ITEM_COUNT As String = "メール詳細_詳細編集項目カウント"
    Private Const ETAX_PRM_NAME_DTL_ITEM_CAPTION As String = "メール詳細_詳細編集項目_見出し"
    Private Const ETAX_PRM_NAME_DTL_ITEM_VALUE As String = "メール詳細_詳細編集項目_内容"
    Private Const ETAX_PRM_NAME_DTL_ITEM_VALUE_TYPE As String = "メール詳細_詳細編集項目_内容_種別"
    Private Const ETAX_PRM_NAME_MPT_ITEM_COUNT As String = "ＭＰＮ用編集項目_項目_カウント"
    Private Const ETAX_PRM_NAME_MPT_ITEM_CAPTION As String = "ＭＰＮ用編集項目_項目_見出し"
    Private Const ETAX_PRM_NAME_MPT_ITEM_VALUE As String = "ＭＰＮ用編集項目_項目_内容"
    Private Const ETAX_PRM_NAME_MPT_ITEM_VALUE_TYPE As String = "ＭＰＮ用編集項目_項目_内容_種別"
    Private Const ETAX_PRM_NAME_DTL_TAX_MSG As String = "納税証明書_メッセージ"
    Private Const ETAX_PRM_NAME_DTL_TAX_BTN_YES As String = "納税証明書_ボタン_はい"
    Private Const ETAX_PRM_NAME_DTL_TAX_BTN_NO As String = "納税証明書_ボタン_いいえ"
    Private Const ETAX_PRM_NAME_DTL_TAX_LINK_YES As String = "納税証明書_リンク_はい"
    Private Const ETAX_PRM_NAME_DTL_TAX_LINK_NO As String = "納税証明書_リンク_いいえ"
    Private Const ETAX_PRM_NAME_DTL_RECV_CAPTION As String = "受信データ（ＸＭＬ）見出し"
    Private Const ETAX_PRM_NAME_DTL_RECV_MSG As String = "受信データ（ＸＭＬ）メッセージ"
    Private Const ETAX_PRM_NAME_DTL_RECV_LINK_NAME As String = "受信データ_リンク項目名称"
    Private Const ETAX_PRM_NAME_DTL_RECV_LINK_INFO As String = "受信データ_リンク情報"
    Private Const ETAX_PRM_NAME_DTL_SEND_MSG As String = "送付書メッセージ"
    Private Const ETAX_PRM_NAME_DTL_SEND_LINK_NAME As String = "送付書_リンク項目名称"
    Private Const ETAX_PRM_NAME_DTL_SEND_LINK_INFO As String = "送付書_リンク情報"
    ''' <summary>
    ''' The values under these two keys are compared with ETSURANKAHI_PERMITTING before a grant
    ''' request or notice download is allowed.
    ''' </summary>
    Private Const ETAX_PRM_NAME_DTL_KOFUSEKYU As String = "交付請求"
    Private Const ETAX_PRM_NAME_DTL_KOFUSEKYU_LINK_DL As String = "リンク_ダウンロード"
    Private Const ETAX_PRM_NAME_DTL_TSUCHISYO As String = "通知書"
    ''' <summary>
    ''' Status key, read by Login, ReceivePrePrint and SaveImmediateInfo and copied into mail files.
    ''' </summary>
    Private Const ETAX_PRM_NAME_DTL_STATUS As String = "ステータス"

    ''' <summary>
    ''' Browsability values; only "1" allows the detail fetch or download, and ReceiveMsg also
    ''' treats a missing or empty flag as "1".
    ''' </summary>
    Private Const ETSURANKAHI_NOT_PERMITTING As String = "0"  '閲覧不許可
    Private Const ETSURANKAHI_PERMITTING As String = "1"      '閲覧許可

    ''' <summary> 関数戻り値 処理成功 </summary>
    Public Const constOK As Integer = 0
    ''' <summary> 関数戻り値 データエラー </summary>
    Public Const constDataErr As Integer = 7
    ''' <summary> 関数戻り値 セットエラー </summary>
    Public Const constSetErr As Integer = 8
    ''' <summary> 関数戻り値 サーバーエラー </summary>
    Public Const constServerErr As Integer = 9

    ''' <summary> S_Ok	  0x00000000	正常終了を表す標準的な戻り値。</summary>
    Public Const S_OK As Integer = 0
    ''' <summary> S_FALSE	  0x00000001	成功ですが、成功の原因が失敗の原因ではない場合にも返されることがあります。</summary>
    Public Const S_FALSE As Integer = 1
    ''' <summary> E_NOINTERFACE	0x80004002	要求されたインターフェイスが呼び出し先のオブジェクトでサポートされていないことを示します。</summary>
    Public Const E_NOINTERFACE As Integer = &H80004002
    ''' <summary> E_POINTER	0x80004003	ポインター パラメーターに無効なポインター (通常は NULL 値) があることを示します。</summary>
    Public Const E_POINTER As Integer = &H80004003
    ''' <summary> E_ABORT	0x80004004	操作が中止されたことを示します。</summary>
    Public Const E_ABORT As Integer = &H80004004
    ''' <summary> E_FAIL	0x80004005	不明なエラーが発生したことを示します。</summary>
    Public Const E_FAIL As Integer = &H80004005
    ''' <summary> E_ACCESSDENIED	0x80070005	アクセスが拒否されたことを示します。</summary>
    Public Const E_ACCESSDENIED As Integer = &H80070005
    ''' <summary> E_OUTOFMEMORY	0x8007000E	システムに十分なメモリがないために操作が失敗したことを示します。</summary>
    Public Const E_OUTOFMEMORY As Integer = &H8007000E
    ''' <summary> E_INVALIDARG	0x80070057	1 つ以上の引数が無効であることを示します。</summary>
    Public Const E_INVALIDARG As Integer = &H80070057

    ''' <summary>
    ''' ANSI import; with wUnique 0 the API builds a unique name from the folder and the first three
    ''' prefix characters and creates the empty file; ReceiveMsg uses it for list entries that carry
    ''' no mail number.
    ''' </summary>
    Private Declare Function GetTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As StringBuilder) As Integer
    ''' <summary>
    ''' ANSI import that writes Key=Value under [Section] of an INI file, creating the file or
    ''' section if absent; SetIni passes its nonzero-on-success result back.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Unicode import that fills the buffer with the file's section names separated by null
    ''' characters; GetSectionNames splits the result.
    ''' </summary>
    <DllImport("KERNEL32.DLL",
               CharSet:=CharSet.Unicode)>
    Private Shared Function GetPrivateProfileSectionNames(ByVal lpszReturnBuffer As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    End Function

    ''' <summary>
    ''' Message box authority state held in IsMessageBoxCertAri: CertNashi before any login, NotCert
    ''' after Login or a failed check, CertAri after a successful ChkMessageBoxAuthority.
    ''' </summary>
    Public Enum MsgboxCert
        NotCert = 0
        CertAri = 1
        CertNashi = 2
    End Enum

    ''' <summary>
    ''' Builds the CLC object and points it at the client ini file; any failure, including a missing
    ''' ini file, becomes one DssEtaxCommunicationException.
    ''' </summary>
    Public Sub New()
        Try
            Me.m_CLCComm = New CLCOMMUNICATIONLib.CLCCommunication
            readServerPath()
        Catch ex As Exception
            Throw New DssEtaxCommunicationException("国税電子申請送受信環境の生成に失敗しました。", ex)
        End Try
    End Sub

    ''' <summary>
    ''' ログイン状態
    ''' </summary>
    Public Property IsLogin() As Boolean
        Get
            IsLogin = m_IsLogin
        End Get
        Set(ByVal value As Boolean)
            m_IsLogin = value
        End Set
    End Property

    ''' <summary> 処理ステータス 戻り値が0(取得成功).1(入力エラー)等のエラー値です。 .
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' </summary>
    Public Property ErrCode() As Integer
        Get
            Return m_ErrCode
        End Get
        Set(ByVal value As Integer)
            m_ErrCode = value
        End Set
    End Property

    ''' <summary> 処理結果を表す文字列が返ります。 .
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' </summary>
    Public Property ErrMessage() As String
        Get
            Return m_ErrMessage
        End Get
        Set(ByVal value As String)
            m_ErrMessage = value
        End Set
    End Property

    ''' <summary>
    ''' 最後にアクセスした画面
    ''' </summary>
    Public Property ScreenID() As String
        Get
            Return m_ScreenID
        End Get
        Set(ByVal value As String)
            m_ScreenID = value
        End Set
    End Property

    ''' <summary>
    ''' CLCCommunication
    ''' </summary>
    Public Property CLCComm() As CLCOMMUNICATIONLib.CLCCommunication
        Get
            CLCComm = m_CLCComm
        End Get
        Set(ByVal value As CLCOMMUNICATIONLib.CLCCommunication)
            m_CLCComm = value
        End Set
    End Property

    ''' <summary>
    ''' HTTPステータス
    ''' </summary>
    Public ReadOnly Property HttpStatusCD() As Integer
        Get
            HttpStatusCD = m_HttpStatusCD
        End Get
    End Property

    ''' <summary>
    ''' デモフラグ
    ''' </summary>
    Public Property DemoFlg() As Boolean
        Get
            Return m_DemoFlg
        End Get
        Set(ByVal value As Boolean)
            m_DemoFlg = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Integer but holds MsgboxCert values; ReceiveMsg refetches mail details for files
    ''' lacking them only while this is CertAri.
    ''' </summary>
    Public Property IsMessageBoxCertAri() As Integer = MsgboxCert.CertNashi

    ''' <summary>
    ''' 閲覧停止対応モジュールの有無を返します
    ''' <value></value>
    ''' <returns>閲覧停止対応モジュールの有無</returns>
    ''' <remarks>ログアウト時に初期化（対応を有に戻す）</remarks>
    ''' </summary>
    Public ReadOnly Property IsEtsuranKahiTaioModule() As Boolean
        Get
            Return m_EtsuranKahiTaioModule
        End Get
    End Property

    ''' <summary>
    ''' 税理士によるログインか否か
    ''' </summary>
    Public ReadOnly Property IsZeirishiLogin() As Boolean
        Get
            IsZeirishiLogin = m_IsZeirishiLogin
        End Get
    End Property

    ''' <summary>
    ''' メインメニューを表示します
    ''' </summary>
    ''' <param name="shikibetsuID">識別者ID</param>
    ''' <returns>成功時True</returns>
    ''' <remarks>
    ''' 申告書等作成システムは事前登録未登録の状態でも入力開始が可能なため、
    ''' その際に情報通信処理日時を表示する情報（情報通信処理日時）が取得できるようにするための処理です。
    ''' ログイン前なのでCLCの再生成は行いません。
    ''' </remarks>
    Public Function SetMainMenu(ByVal shikibetsuID As String) As Boolean
        ' Stays True only when the server answers with screen 010; 180, 190 and any other screen
        ' make it False.
        Dim result As Boolean = True

        ' Demo mode skips creating the CLC object and sends nothing.
        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' After Logout the object is Nothing; recreating it here with the ini path is what
            ' prepares the object for the next Login.
            If m_CLCComm Is Nothing Then
                m_CLCComm = New CLCOMMUNICATIONLib.CLCCommunicationClass
                ' CLCCommunication.iniを読み込む
                readServerPath()
            End If
            ' ログイン
            m_CLCRequest010 = Me.m_CLCComm.CreateRequest("XU00S010", System.Reflection.Missing.Value)
            ' Only the user ID is sent with XU00S010; the password goes with XU00S010_1 in Login.
            Me.m_CLCRequest010.SetParameter("sUserId", shikibetsuID)
            ' SendRequest resets ErrCode to constOK, and SetServerErrInfo only raises it, so the
            ' two must run in this order for every send.
            Call SendRequest()
            Call SetServerErrInfo()
            ' SetServerErrInfo reports screen 010 as a logout, but 010 is the expected answer to
            ' this request, so that case is turned back into success; any other server error
            ' returns False with the message SetServerErrInfo set.
            If Me.ErrCode = constServerErr Then
                If Me.ScreenID = ConstScreenID010 Then
                    ' 正常動作
                    Me.ErrCode = constOK
                    Me.ErrMessage = ""
                Else
                    Return False
                End If
            End If

            Select Case Me.ScreenID
                Case ConstScreenID010
                    ' ログインOK
                Case ConstScreenID180
                    ' メンテ中
                    Call MaintenanceProc()
                    result = False
                ' A 190 screen here is reported as maintenance without acknowledging the notice.
                Case ConstScreenID190
                    ' サーバーエラー
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "現在、受付システムでメンテナンス中です。"
                    Logger.PutLog("受付システムエラー画面：[ConstScreenID190]")
                    result = False
                Case Else
                    ' その他エラー
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "不明なエラーが発生しました。"
                    Logger.PutLog("受付システムエラー画面：[" & Me.ScreenID & "]")
                    result = False
            End Select
            Return result

        Catch e As Exception
            ' ログインエラー
            Me.ErrCode = constServerErr
            Me.ErrMessage = "通信エラーが発生しました。"
            Logger.PutLog("通信エラー：[" & e.Message & "][" & e.InnerException?.Message & "]")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' ログインします
    ''' </summary>
    ''' <param name="shikibetsuID">識別者ID</param>
    ''' <param name="password">パスワード</param>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function Login(ByVal shikibetsuID As String, ByVal password As String) As Boolean

        ' Reset before the demo check, so every login, demo included, starts as NotCert and not as
        ' an IsZeirishiLogin session.
        IsMessageBoxCertAri = MsgboxCert.NotCert
        m_IsZeirishiLogin = False

        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Me.IsLogin = True
            Return True
        End If

        ' Kept False until the server accepts the credentials, so every failure path below leaves
        ' the session marked as logged out.
        Me.IsLogin = False

        ' Uses m_CLCComm as it is; after Logout it is Nothing until SetMainMenu runs, and the
        ' resulting exception lands in the catch as a communication error.
        Try
            ' ログイン
            m_CLCRequest010 = Me.m_CLCComm.CreateRequest("XU00S010_1", System.Reflection.Missing.Value)
            Me.m_CLCRequest010.SetParameter("sUserId", shikibetsuID)
            Me.m_CLCRequest010.SetParameter("sPwd", password)
            Call SendRequest()

            Call SetServerErrInfo()
            If Me.ErrCode = constServerErr Then
                ' Any server error ends the login here; a 190 notice is acknowledged first.
                If Me.ScreenID = ConstScreenID190 Then
                    Call CommonMsgProc()
                End If
                Return False
            End If

            ' Set before the screen check; maintenance and failed 190 paths clear it again.
            Me.IsLogin = True

            ' The title comes from the last 190 screen parsed, possibly by an earlier call; these
            ' titles give constSetErr but keep the login successful, and the ScreenID branch below
            ' can replace the code, e.g. screen 020 sets constOK.
            Select Case m_scr190Title
                Case "確認中", "更新中", "初期登録エラー", "更新エラー"
                    Me.ErrCode = constSetErr
                    Me.ErrMessage = m_scr190SubTitle
                    bln = True
                Case "事前登録可能期間切れ"
                    Me.ErrCode = constSetErr
                    Me.ErrMessage = "電子証明書の事前登録可能期間をすぎています。"
                    bln = True
            End Select

            ' ErrCode 1 means the server opened a registration screen right after login, with
            ' ErrMessage naming what must be registered: 030 password, 250 payment confirmation
            ' number, 040 certificate; the login still returns True.
            Select Case Me.ScreenID
                Case ConstScreenID030
                    ' 暗証番号の変更画面
                    m_CLCResponse030 = Me.m_CLCComm.GetResponse
                    Me.ErrCode = 1
                    Me.ErrMessage = "暗証番号"
                Case ConstScreenID250
                    ' 納税用確認番号の登録画面
                    m_CLCResponse250 = Me.m_CLCComm.GetResponse
                    Me.ErrCode = 1
                    Me.ErrMessage = "納税用確認番号"
                Case ConstScreenID040
                    ' 電子証明書の登録・更新画面
                    m_CLCResponse040 = Me.m_CLCComm.GetResponse
                    Me.ErrCode = 1
                    Me.ErrMessage = "電子証明書"
                Case ConstScreenID020
                    m_CLCResponse020 = Me.m_CLCComm.GetResponse
                    Me.ErrCode = constOK
                    Me.ErrMessage = ""
                Case ConstScreenID180
                    ' メンテ中
                    Call MaintenanceProc()
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "現在、受付システムでメンテナンス中です。"
                    bln = False
                    Me.IsLogin = False
                ' The notice is acknowledged and the screen after it reparsed; a server error
                ' there or a move to maintenance undoes the login.
                Case ConstScreenID190
                    ' サーバーエラー
                    Call CommonMsgProc()
                    Call SetServerErrInfo()
                    If Me.ErrCode = constServerErr Then
                        bln = False
                        Me.IsLogin = False
                    End If
                    If Me.ScreenID = ConstScreenID180 Then
                        Call MaintenanceProc()
                        Me.ErrCode = constServerErr
                        Me.ErrMessage = "現在、受付システムでメンテナンス中です。"
                        bln = False
                        Me.IsLogin = False
                    End If
            End Select

            ' Reads the current ScreenID, so a 190 notice that led to 020 also reaches this check;
            ' the status value is trimmed and matched exactly against the five listed codes.
            If ScreenID = ConstScreenID020 Then
                Dim value As String = m_CLCComm.GetResponse.GetValue(ETAX_PRM_NAME_DTL_STATUS).Trim
                If (New String() {"103", "104", "105", "107", "108"}).Contains(value) Then
                    m_IsZeirishiLogin = True
                End If
            End If

            Return bln
        Catch e As Exception
            ' ログインエラー
            Me.IsLogin = False
            Me.ErrCode = constServerErr
            Me.ErrMessage = "通信エラーが発生しました。"
            Logger.PutLog("通信エラー：[" & e.Message & "][" & e.InnerException?.Message & "]")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ログアウトします
    ''' </summary>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function Logout() As Boolean
        ' Cleared first, so the session counts as logged out even in demo mode or when the logout
        ' request fails.
        Me.IsLogin() = False

        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' Leaves the certificate screen with a blank file selection, because the logout
            ' request below is sent only from screen 020.
            If Me.ScreenID = ConstScreenID040 Then
                ' 電子証明書の登録・更新画面
                m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
                m_CLCRequest040.SetParameter("sEcertFileSel", " ")
                Call SendRequest()
            End If

            ' ログアウト
            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020", System.Reflection.Missing.Value)
                Call SendRequest()
                Me.ErrCode = constOK
                Me.ErrMessage = "ログアウトしました。"
            Else
                Me.ErrCode = constOK
                Me.ErrMessage = ""
            End If

            ' After this the object is gone, and the next Login needs SetMainMenu first; when an
            ' exception occurs the object is kept.
            Me.m_CLCComm = Nothing
            Return bln
        Catch e As Exception
            ' ログインエラー
            Me.ErrCode = constServerErr
            Me.ErrMessage = "ログアウトの処理中にエラーが発生しました。" & vbCrLf & e.Message
        End Try
    End Function

    ''' <summary>
    ''' 暗証番号の変更・登録をします
    ''' </summary>
    ''' <param name="oldPassword">旧パスワード</param>
    ''' <param name="newPassword">新パスワード</param>
    ''' <param name="chkPassword">新パスワード（確認用）</param>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetAnshoBango(ByVal oldPassword As String, ByVal newPassword As String, ByVal chkPassword As String) As Boolean
        ' Becomes False only when the result screens below show a rejection or maintenance; early
        ' exits return False directly.
        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = "暗証番号を登録しました。"
            Return True
        End If

        ' Outside the Try, so a failed send here propagates as DssEtaxCommunicationException
        ' instead of being reported through ErrCode.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If
        
        Try
            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                ' Moves from the menu to the password change screen.
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020_BUSINESS_3", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                ' A timeout notice is acknowledged and the message replaced with a retry request.
                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Call CommonMsgProc()
                        Me.ErrMessage = "暗証番号登録中にタイムアウトしました。再度、実行してください。"
                        Return False
                    End If
                End If
            End If

            ' A 190 notice that isn't a server error, such as an update check, is acknowledged and
            ' the screen after it reparsed before continuing.
            If Me.ScreenID = ConstScreenID190 Then
                Call CommonMsgProc()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
            End If

            If Me.ScreenID = ConstScreenID180 Then
                ' メンテ中
                Call MaintenanceProc()
                Return False
            End If

            ' 暗証番号の変更
            m_CLCRequest030 = Me.m_CLCComm.CreateRequest("XU00S030", System.Reflection.Missing.Value)
            Me.m_CLCRequest030.SetParameter("sOldPwd", oldPassword)
            Me.m_CLCRequest030.SetParameter("sNewPwd", newPassword)
            Me.m_CLCRequest030.SetParameter("sNewPwdKknn", chkPassword)
            Call SendRequest()

            ' A notice that is already a server error after the change, such as a timeout, ends
            ' here with a retry message.
            Call SetServerErrInfo()
            If Me.ErrCode = constServerErr Then
                If Me.ScreenID = ConstScreenID190 Then
                    Me.ErrMessage = "暗証番号登録中にタイムアウトしました。再度、実行してください。"
                End If
                Return False
            End If

            ' The change result arrives as a 190 notice; after acknowledging it, the next screen
            ' decides: 020 success, 030 again means the input was rejected, 250 or 040 give code 1
            ' naming the next registration, 180 is maintenance, and another 190 is acknowledged
            ' once more.
            Select Case Me.ScreenID
                Case ConstScreenID190
                    Call CommonMsgProc()
                    Call SetServerErrInfo()
                    If Me.ErrCode = constServerErr Then
                        Return False
                    End If
                    Select Case Me.ScreenID
                        Case ConstScreenID020
                            Me.ErrCode = constOK
                            Me.ErrMessage = "暗証番号を登録しました。"
                        Case ConstScreenID030
                            Me.ErrCode = constDataErr
                            Me.ErrMessage = "暗証番号の入力内容が不正です。"
                            bln = False
                        Case ConstScreenID250
                            Me.ErrCode = 1
                            Me.ErrMessage = "納税用確認番号等の登録・更新を行ってください。"
                        Case ConstScreenID040
                            Me.ErrCode = 1
                            Me.ErrMessage = "電子証明書の登録・更新を行ってください。"
                        Case ConstScreenID180
                            Call MaintenanceProc()
                            bln = False
                        Case ConstScreenID190
                            Call CommonMsgProc()
                            Call SetServerErrInfo()
                            If Me.ErrCode = constServerErr Then
                                Return False
                            End If
                            If Me.ScreenID = ConstScreenID180 Then
                                Call MaintenanceProc()
                                bln = False
                            End If
                    End Select
                ' Maintenance directly after the change request also makes the call fail.
                Case ConstScreenID180
                    Call MaintenanceProc()
                    bln = False
            End Select
            Return bln
        Catch e As Exception
            ' エラー
            Me.ErrCode = constServerErr
            Me.ErrMessage = "暗証番号登録中にエラーが発生しました。"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 電子証明書の登録・更新画面からの戻り処理
    ''' </summary>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetShomeisyoAfterProc() As Boolean

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        ' Only leaves the certificate screen; it checks no answer and always returns True.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If
        Return True
    End Function

    ''' <summary>
    ''' 暗証番号変更・登録後処理
    ''' </summary>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetAnshoBangoAfterProc() As Boolean

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' 暗証番号の変更画面
            If Me.ScreenID = ConstScreenID030 Then
                m_CLCRequest030 = Me.m_CLCComm.CreateRequest("XU00S030_2", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
                If (Me.ScreenID = ConstScreenID010 Or Me.ScreenID = ConstScreenID020) Then
                    Me.ErrCode = constOK
                    Me.ErrMessage = ""
                    Return True
                Else
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = ""
                    Return False
                End If
            End If
        Catch e As Exception
            ' Unlike SetAnshoBango, failures here are rethrown wrapped rather than reported
            ' through ErrCode.
            Throw New DssEtaxCommunicationException("暗証番号登録後の画面遷移エラーが発生しました。", e)
        End Try
    End Function

    ''' <summary>
    ''' 納税用確認番号等の登録をします
    ''' </summary>
    ''' <param name="nozeiNo">確認納税額</param>
    ''' <param name="nozeiName">確認納税者氏名等</param>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetNozeiKakuninInfo(ByVal nozeiNo As String, ByVal nozeiName As String) As Boolean
        ' Becomes False only for rejection or maintenance after the request; early exits return
        ' False directly.
        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = "納税用確認番号等を登録しました。"
            Return True
        End If

        Try
            ' Here the certificate screen is left inside the Try, so a failure is reported through
            ' ErrCode.
            If Me.ScreenID = ConstScreenID040 Then
                ' 電子証明書の登録・更新画面
                m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
                m_CLCRequest040.SetParameter("sEcertFileSel", " ")
                Call SendRequest()
            End If

            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                ' Moves from the menu to the payment confirmation number screen.
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020_BUSINESS_6", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Call CommonMsgProc()
                        Me.ErrMessage = "納税用確認番号登録・変更中にタイムアウトしました。再度、実行してください。"
                        Return False
                    End If
                End If
            End If

            If Me.ScreenID = ConstScreenID190 Then
                Call CommonMsgProc()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
            End If

            If Me.ScreenID = ConstScreenID180 Then
                ' メンテ中
                Call MaintenanceProc()
                Return False
            End If


            ' 納税用確認番号等の登録
            m_CLCRequest250 = Me.m_CLCComm.CreateRequest("XU00S250", System.Reflection.Missing.Value)
            Me.m_CLCRequest250.SetParameter("sNziPwd", nozeiNo)
            Me.m_CLCRequest250.SetParameter("sNziKnShmNm", nozeiName)
            Call SendRequest()

            Call SetServerErrInfo()
            If Me.ErrCode = constServerErr Then
                If Me.ScreenID = ConstScreenID190 Then
                    Me.ErrMessage = "納税用確認番号登録・変更中にタイムアウトしました。再度、実行してください。"
                End If
                Return False
            End If
        Catch e As Exception
            ' エラー
            Me.ErrCode = constServerErr
            Me.ErrMessage = "納税用確認番号登録・変更中にエラーが発生しました。"
            Return False
        End Try

        ' A second Try so that errors while reading the result get their own message, separate
        ' from errors while sending.
        Try
            Select Case Me.ScreenID
                Case ConstScreenID190
                    Call CommonMsgProc()
                    Call SetServerErrInfo()
                    If Me.ErrCode = constServerErr Then
                        Return False
                    End If
                    ' 020 means stored, 250 again means the server rejected the input, and 040
                    ' means a certificate registration is still required.
                    Select Case Me.ScreenID
                        Case ConstScreenID020
                            Me.ErrCode = constOK
                            Me.ErrMessage = "納税用確認番号等を登録しました。"
                        Case ConstScreenID250
                            Me.ErrCode = constDataErr
                            Me.ErrMessage = "納税用確認番号等の入力内容が不正です。"
                            bln = False
                        Case ConstScreenID040
                            Me.ErrCode = 1
                            Me.ErrMessage = "電子証明書の登録・更新を行ってください。"
                        Case ConstScreenID190
                            Call CommonMsgProc()
                            Call SetServerErrInfo()
                            If Me.ErrCode = constServerErr Then
                                Return False
                            End If
                            If Me.ScreenID = ConstScreenID180 Then
                                Call MaintenanceProc()
                                bln = False
                            End If
                    End Select
                Case ConstScreenID180
                    Call MaintenanceProc()
                    bln = False
            End Select
            Return bln
        Catch e As Exception
            Me.ErrCode = constServerErr
            Me.ErrMessage = "納税用確認番号登録・変更後の処理でエラーが発生しました。"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 納税用確認番号等登録後処理
    ''' </summary>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetNozeiKakuninInfoAfterProc() As Boolean

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' 納税用確認番号の登録画面
            If Me.ScreenID = ConstScreenID250 Then
                m_CLCRequest250 = Me.m_CLCComm.CreateRequest("XU00S250_2", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
                If (Me.ScreenID = ConstScreenID010 Or Me.ScreenID = ConstScreenID020) Then
                    Me.ErrCode = constOK
                    Me.ErrMessage = ""
                    Return True
                Else
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = ""
                    Return False
                End If
            End If
        Catch e As Exception
            Throw New DssEtaxCommunicationException("納税用確認番号登録後の画面遷移エラーが発生しました。", e)
        End Try
    End Function

    ''' <summary>
    ''' 電子証明書の登録・更新をします
    ''' </summary>
    ''' <param name="sendFile">送信ファイル</param>
    ''' <param name="saveFolder">ファイル保存フォルダ</param>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetShomeisho(ByVal sendFile As String, ByVal saveFolder As String) As Boolean
        ' Becomes False for the registration notice titles below or maintenance after the upload;
        ' other exits return False directly.
        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' From the menu, XU00S020_BUSINESS_5 opens the certificate screen; there is no
            ' separate leave-040 step because the upload below is the 040 action itself.
            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020_BUSINESS_5", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()

                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Me.ErrMessage = "電子証明書登録・更新中にタイムアウトしました。再度、実行してください。"
                        Call CommonMsgProc()
                        Return False
                    End If
                End If

                ' A non-fatal notice is acknowledged; if that leads back to 020 the certificate is
                ' not sent, and an expired-registration title sets constSetErr before returning
                ' False.
                If Me.ScreenID = ConstScreenID190 Then
                    Call CommonMsgProc()
                    If Me.ScreenID = ConstScreenID020 Then
                        Select Case m_scr190Title
                            Case "事前登録可能期間切れ"
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = "電子証明書の事前登録可能期間をすぎています。"
                        End Select
                        Return False
                    End If
                    ' These titles make the method return False, but the certificate request below
                    ' is still sent.
                    Select Case m_scr190Title
                        Case "確認中", "更新中", "初期登録エラー", "更新エラー"
                            Me.ErrCode = constSetErr
                            Me.ErrMessage = m_scr190SubTitle
                            bln = False
                    End Select

                End If

            ElseIf Me.ScreenID = ConstScreenID180 Then
                ' メンテ中
                Call MaintenanceProc()
                Return False
            End If

            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", sendFile)
            Call SendRequest()

            Call SetServerErrInfo()
            If Me.ErrCode = constServerErr Then
                If Me.ScreenID = ConstScreenID190 Then
                    Me.ErrMessage = "電子証明書登録・更新中にタイムアウトしました。再度、実行してください。"
                End If
                Return False
            End If

        Catch ex As Exception
            Me.ErrCode = constServerErr
            Me.ErrMessage = "電子証明書登録・更新中にエラーが発生しました。"
            Return False
        End Try

        ' Screen 050 carries the receipt: its folder is created if needed and SaveImmediateInfo
        ' writes it with the default number "00000" (five items) before XU00S050 closes the
        ' screen; other screens return bln unchanged.
        Try
            Select Case Me.ScreenID
                Case ConstScreenID050
                    m_CLCResponse050 = Me.m_CLCComm.GetResponse
                    If Not System.IO.Directory.Exists(saveFolder) Then
                        System.IO.Directory.CreateDirectory(saveFolder)
                    End If
                    Call SaveImmediateInfo(saveFolder)

                    m_CLCRequest050 = Me.m_CLCComm.CreateRequest("XU00S050", System.Reflection.Missing.Value)
                    Call SendRequest()

                    Call SetServerErrInfo()
                    If Me.ErrCode = constServerErr Then
                        Return False
                    End If

                    ' Closing the receipt should land on the menu; maintenance instead makes the
                    ' call fail.
                    Select Case Me.ScreenID
                        Case ConstScreenID020
                            Me.ErrCode = constOK
                            Me.ErrMessage = ""
                        Case ConstScreenID180
                            Call MaintenanceProc()
                            bln = False
                    End Select
            End Select
            Return bln
        Catch e As Exception
            Me.ErrCode = constServerErr
            Me.ErrMessage = "電子証明書登録・更新後の処理でエラーが発生しました。"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 電子証明書登録・更新後処理
    ''' </summary>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetShomeishoAfterProc() As Boolean

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' 電子証明書の登録・更新画面
            If Me.ScreenID = ConstScreenID040 Then
                m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_2", System.Reflection.Missing.Value)
                m_CLCRequest040.SetParameter("sEcertFileSel", " ")
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
                If (Me.ScreenID = ConstScreenID010 Or Me.ScreenID = ConstScreenID020) Then
                    Me.ErrCode = constOK
                    Me.ErrMessage = ""
                    Return True
                Else
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = ""
                    Return False
                End If
            End If
        Catch e As Exception
            Throw New DssEtaxCommunicationException("電子証明書登録・更新後の画面遷移エラーが発生しました。", e)
        End Try
    End Function

    ''' <summary>
    ''' メールアドレスの登録・変更をします
    ''' </summary>
    ''' <param name="newMail">新メールアドレス</param>
    ''' <param name="chkMail">新メールアドレス(確認用)</param>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetMail(ByVal newMail As String, ByVal chkMail As String) As Boolean
        ' Becomes False only for a rejection or maintenance after the request.
        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = "メール登録しました。"
            Return True
        End If

        Try
            ' Leaves the certificate screen first, since the mail change starts from the menu.
            If Me.ScreenID = ConstScreenID040 Then
                ' 電子証明書の登録・更新画面
                m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
                m_CLCRequest040.SetParameter("sEcertFileSel", " ")
                Call SendRequest()
            End If

            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                ' Moves from the menu to the mail address screen.
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020_BUSINESS_4", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Call CommonMsgProc()
                        Me.ErrMessage = "メール登録中にタイムアウトしました。再度、実行してください。"
                        Return False
                    End If
                End If
            End If

            If Me.ScreenID = ConstScreenID190 Then
                Call CommonMsgProc()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
            End If

            If Me.ScreenID = ConstScreenID180 Then
                ' メンテ中
                Call MaintenanceProc()
                Return False
            End If


            ' メールアドレスの変更
            m_CLCRequest160 = Me.m_CLCComm.CreateRequest("XU00S160", System.Reflection.Missing.Value)
            Me.m_CLCRequest160.SetParameter("sNewMaddr", newMail)
            Me.m_CLCRequest160.SetParameter("sNewMaddrKknn", chkMail)
            Call SendRequest()

            Call SetServerErrInfo()
            If Me.ErrCode = constServerErr Then
                If Me.ScreenID = ConstScreenID190 Then
                    Me.ErrMessage = "メール登録中にタイムアウトしました。再度、実行してください。"
                End If
                Return False
            End If
        Catch e As Exception
            Me.ErrCode = constServerErr
            Me.ErrMessage = "メール登録中にエラーが発生しました。"
            Return False
        End Try

        Try
            Select Case Me.ScreenID
                Case ConstScreenID190
                    Call CommonMsgProc()
                    Call SetServerErrInfo()
                    If Me.ErrCode = constServerErr Then
                        Return False
                    End If
                    ' 020 means stored and 160 again means the server rejected the address.
                    Select Case Me.ScreenID
                        Case ConstScreenID020
                            Me.ErrCode = constOK
                            Me.ErrMessage = "メール登録しました。"
                        Case ConstScreenID160
                            Me.ErrCode = constDataErr
                            Me.ErrMessage = "メールアドレス内容が不正です。"
                            bln = False
                        Case ConstScreenID190
                            Call CommonMsgProc()
                            Call SetServerErrInfo()
                            If Me.ErrCode = constServerErr Then
                                Return False
                            End If
                            If Me.ScreenID = ConstScreenID180 Then
                                Call MaintenanceProc()
                                bln = False
                            End If
                    End Select
                Case ConstScreenID180
                    Call MaintenanceProc()
                    bln = False
            End Select
            Return bln
        Catch e As Exception
            Me.ErrCode = constServerErr
            Me.ErrMessage = "メール登録後の処理でエラーが発生しました。"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' メールアドレス登録・更新後処理
    ''' </summary>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetMailAfterProc() As Boolean

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' Acts only on screen 160; XU00S160_2 must land on 010 or 020, and any other screen
            ' counts as a server error.
            If Me.ScreenID = ConstScreenID160 Then
                ' メールアドレス設定・変更終了画面
                m_CLCRequest160 = Me.m_CLCComm.CreateRequest("XU00S160_2", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
                If (Me.ScreenID = ConstScreenID010 Or Me.ScreenID = ConstScreenID020) Then
                    Me.ErrCode = constOK
                    Me.ErrMessage = ""
                    Return True
                Else
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = ""
                    Return False
                End If
            End If
        Catch e As Exception
            Throw New DssEtaxCommunicationException("メール登録後の画面遷移エラーが発生しました。", e)
        End Try
    End Function

    ''' <summary>
    ''' 納税申告書を送信します
    ''' </summary>
    ''' <param name="sendFile">送信ファイル</param>
    ''' <param name="saveFolder">ファイル保存フォルダ</param>
    ''' <param name="komonsakiID">顧問先納税者ID</param>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function SetData(ByVal sendFile As String, ByVal saveFolder As String, ByVal komonsakiID As String) As Boolean
        ' Set False only by the notice handling on screen 020; every other exit returns a literal
        ' value.
        Dim bln As Boolean = True

        ' Demo mode renames the file as a sent file without any network use; a failure in the copy
        ' is reported like a failed send.
        If Me.DemoFlg Then

            ' A failure in the demo copy is reported like a failed send; nothing goes to the network.
            Try
                '　送信済みののログファイル名部分の設定
                Dim strDateTime As String
                ' Each part is zero-padded to two digits, so month 3 becomes "03" and hour 14
                ' stays "14", giving a twelve-digit year-month-day-hour-minute stamp.
                strDateTime = Now.Year.ToString _
                            & IIf(Now.Month.ToString.Length = 1, "0" & Now.Month.ToString, Now.Month.ToString) _
                            & IIf(Now.Day.ToString.Length = 1, "0" & Now.Day.ToString, Now.Day.ToString) _
                            & IIf(Now.Hour.ToString.Length = 1, "0" & Now.Hour.ToString, Now.Hour.ToString) _
                            & IIf(Now.Minute.ToString.Length = 1, "0" & Now.Minute.ToString, Now.Minute.ToString)
                Dim copiedName As String
                ' For "C:\work\abc.xtx", InStr on the upper-cased path finds ".XTX" at 12, Left
                ' keeps "C:\work\abc", and the copy becomes "C:\work\abc済" plus the stamp plus
                ' ".XTX"; a name without ".xtx" makes InStr return 0 and Left throw
                ' ArgumentException.
                copiedName = Microsoft.VisualBasic.Left(sendFile, InStr(UCase(sendFile), ".XTX") - 1) _
                           & "済" & strDateTime & ".XTX"
                FileCopy(sendFile, copiedName)
                ' The original is deleted only once the copy exists, so a failed copy leaves the
                ' file in place.
                If System.IO.File.Exists(copiedName) Then
                    System.IO.File.Delete(sendFile)
                End If
                ' 通信成功
                Me.ErrCode = constOK
                Me.ErrMessage = ""
                Return True
            Catch ex As Exception
                Throw New DssEtaxCommunicationException("申告等データ送信中にエラーが発生しました。", ex)
            End Try
        End If

        ' Outside the Try, so a failure here propagates as DssEtaxCommunicationException.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                ' Moves from the menu to the send screen.
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020_BUSINESS_1", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Call CommonMsgProc()
                        Me.ErrMessage = "タイムアウトしました。再度、実行してください。"
                        Return False
                    End If
                End If

                ' When the notice leads back to 020, the file is not sent, and False is returned
                ' with the notice in ErrMessage.
                If Me.ScreenID = ConstScreenID190 Then
                    Call CommonMsgProc()
                    If Me.ScreenID = ConstScreenID020 Then
                        Select Case m_scr190Title
                            Case "確認中", "更新中", "初期登録エラー", "更新エラー"
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = m_scr190SubTitle
                                bln = False
                            Case "事前登録可能期間切れ"
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = "電子証明書の事前登録可能期間をすぎています。"
                                bln = False
                            Case Else
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = m_scr190Title & vbCrLf & m_scr190SubTitle
                                bln = False
                        End Select

                        Return bln
                    End If
                End If
            End If

            ' Maintenance is checked only after the menu handling, so it also catches maintenance
            ' reached from other screens.
            If Me.ScreenID = ConstScreenID180 Then
                ' メンテ中
                Call MaintenanceProc()
                Return False
            End If


            ' 申告書等データの送信
            m_CLCRequest070 = Me.m_CLCComm.CreateRequest("XU00S070", System.Reflection.Missing.Value)
            Me.m_CLCRequest070.SetParameter("sSendFileSel", sendFile)
            Call SendRequest()

            Call SetServerErrInfo()
            If Me.ErrCode = constServerErr Then
                If Me.ScreenID = ConstScreenID190 Then
                    Me.ErrMessage = "タイムアウトしました。再度、実行してください。"
                End If
                Return False
            End If
            ' On screen 080 the receipt is cached and saved with the client ID (six items unless
            ' it is "00000"), XU00S080 closes it, and the file is renamed; any other screen
            ' returns True without saving or renaming.
            Select Case Me.ScreenID
                Case ConstScreenID080
                    m_CLCResponse080 = Me.m_CLCComm.GetResponse
                    Call SaveImmediateInfo(saveFolder, komonsakiID)

                    m_CLCRequest080 = Me.m_CLCComm.CreateRequest("XU00S080", System.Reflection.Missing.Value)
                    Call SendRequest()
                    '送信済みのための移動
                    Dim strDateTime As String
                    strDateTime = Now.Year.ToString _
                               & IIf(Now.Month.ToString.Length = 1, "0" & Now.Month.ToString, Now.Month.ToString) _
                               & IIf(Now.Day.ToString.Length = 1, "0" & Now.Day.ToString, Now.Day.ToString) _
                               & IIf(Now.Hour.ToString.Length = 1, "0" & Now.Hour.ToString, Now.Hour.ToString) _
                               & IIf(Now.Minute.ToString.Length = 1, "0" & Now.Minute.ToString, Now.Minute.ToString)
                    Dim copiedName As String
                    copiedName = Microsoft.VisualBasic.Left(sendFile, InStr(UCase(sendFile), ".XTX") - 1) _
                               & "済" & strDateTime & ".XTX"
                    FileCopy(sendFile, copiedName)
                    If System.IO.File.Exists(copiedName) Then
                        System.IO.File.Delete(sendFile)
                    End If


                    ' Checks the screen XU00S080 led to only after the rename, so a server error
                    ' here returns False with the file already renamed.
                    Call SetServerErrInfo()
                    If Me.ErrCode = constServerErr Then
                        Return False
                    End If
            End Select
            Return bln
        Catch e As Exception
            ' Unlike the other operations, failures here are rethrown wrapped rather than reported
            ' through ErrCode.
            Throw New DssEtaxCommunicationException("申告等データ送信中にエラーが発生しました。", e)
        End Try

    End Function

    ''' <summary>
    ''' メッセージボックス一覧の取得を行います
    ''' </summary>
    ''' <param name="saveFolder">EメッセージXML保存フォルダ</param>
    ''' <param name="msgFlg">EメッセージXML取得要否</param>
    ''' <param name="maxMsgCount">EメッセージXML取得最大件数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMsgList(ByVal saveFolder As String, ByVal msgFlg As Boolean,
                                  Optional ByVal maxMsgCount As Integer = 0, Optional loginRiyoshaID As String = "") As Boolean
        ' Set False only by the notice handling on screen 020.
        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            GetMsgList = True
            Exit Function
        End If

        ' Outside the Try, so a failure here propagates as DssEtaxCommunicationException.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                ' Moves from the menu to the message box list.
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020_BUSINESS_2", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Call CommonMsgProc()
                        Me.ErrMessage = "タイムアウトしました。再度、実行してください。"
                        GetMsgList = False
                        Exit Function
                    End If
                End If

                If Me.ScreenID = ConstScreenID190 Then
                    Call CommonMsgProc()
                    ' When the notice leads back to 020, no list is read, and False is returned
                    ' with the notice in ErrMessage.
                    If Me.ScreenID = ConstScreenID020 Then
                        Select Case m_scr190Title
                            Case "確認中", "更新中", "初期登録エラー", "更新エラー"
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = m_scr190SubTitle
                                bln = False
                            Case "事前登録可能期間切れ"
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = "電子証明書の事前登録可能期間をすぎています。"
                                bln = False
                            Case Else
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = m_scr190Title & vbCrLf & m_scr190SubTitle
                                bln = False
                        End Select
                        GetMsgList = bln
                        Exit Function
                    End If
                End If
            End If

            ' Maintenance reached from any screen stops the list read.
            If Me.ScreenID = ConstScreenID180 Then
                ' メンテ中
                Call MaintenanceProc()
                GetMsgList = False
                Exit Function
            End If

            ' ReceiveMsg reads the response of the last send, so it must run right after this
            ' navigation; its own exceptions are wrapped a second time by the catch below.
            Return ReceiveMsg(saveFolder, msgFlg, maxMsgCount, loginRiyoshaID)

        Catch ex As Exception
            Throw New DssEtaxCommunicationException("メッセージボックス一覧取得中にエラーが発生しました。", ex)
        End Try

    End Function

    ''' <summary>
    ''' ＸＭＬファイルのダウンロードを行います
    ''' </summary>
    ''' <param name="mailNo">Ｅメッセージ通番</param>
    ''' <param name="xmlFilePath">ＸＭＬファイル出力フルパス</param>
    ''' <param name="dataCheckOnly">データチェックのみか否か</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DownloadXML(ByVal mailNo As String, ByVal xmlFilePath As String,
                                 Optional ByVal dataCheckOnly As Boolean = False) As Boolean
        ' Demo mode writes no file and still reports success.
        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        ' Leaves the certificate screen first; outside the Try, so a failure here propagates.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            ' From the list the mail is selected directly; from any other screen XU00S100_6 first
            ' goes back to the list, then the mail is selected.
            If Me.ScreenID = ConstScreenID090 Then
                ' メッセージボックス一覧
                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            Else
                ' ログイン完了後、メニュー画面
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()

                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            End If

            ' The selected mail's detail response, read for its receive-data link.
            m_CLCResponse100 = Me.m_CLCComm.GetResponse

            'メール一覧からのDLだと状況が分からないため、リンク情報の値が空のときにＤＬしないようにする
            Dim linkInfo As String = m_CLCResponse100.GetValue(ETAX_PRM_NAME_DTL_RECV_LINK_INFO)
            ' No link means nothing to download: back to the list and False, with ErrCode still
            ' constOK from SendRequest, so False here is not a server error.
            If linkInfo = "" Then
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()
                Return False
            End If

            ' A check-only call stays on the mail detail, where ScreenID isn't 090, so the next
            ' download goes back through XU00S100_6 first.
            If dataCheckOnly Then Return True

            ' The link value is passed to the CLC object, which writes the file to the given path
            ' before the list is shown again.
            Me.m_CLCComm.DownloadFile(linkInfo, xmlFilePath, Nothing)

            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
            Call SendRequest()

            Return True
        Catch
            Me.ErrCode = constServerErr
            Me.ErrMessage = "ＸＭＬファイルのダウンロード中にエラーが発生しました。"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 送付書の引き当て発送用XMLファイルのダウンロード
    ''' </summary>
    ''' <param name="OutputFileName">送付書等データ引き当て票XMLファイル出力フォルダパス名</param>
    ''' <returns>成功true 失敗False</returns>
    ''' <remarks></remarks>
    Public Function RecieveSendingList(ByVal MailNo As String, ByVal OutputFileName As String) As Boolean
        ' Demo mode writes nothing and reports success.
        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        ' Outside the Try, so a failure here propagates as DssEtaxCommunicationException.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            ' Same mail selection path as DownloadXML: direct from the list, otherwise back to the
            ' list first.
            If Me.ScreenID = ConstScreenID090 Then
                ' メッセージボックス一覧
                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", MailNo)
                Call SendRequest()
            Else
                ' ログイン完了後、メニュー画面
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()

                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", MailNo)
                Call SendRequest()
            End If

            m_CLCResponse100 = Me.m_CLCComm.GetResponse

            'ダウンロードリンク情報がブランクの場合
            If m_CLCResponse100.GetValue(ETAX_PRM_NAME_DTL_RECV_LINK_INFO) = "" Then
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()
                Return False
            End If

            ' XU00S100_5 loads the sending list, and SaveResponseXml writes that response to the
            ' output file.
            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_5", System.Reflection.Missing.Value)
            Call SendRequest()

            Me.m_CLCComm.SaveResponseXml(OutputFileName)

            '引き当て発送ファイルを取得した旨の通知
            m_CLCRequest140 = Me.m_CLCComm.CreateRequest("XU00S140", System.Reflection.Missing.Value)
            Call SendRequest()

            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
            Call SendRequest()

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' お知らせメールの納税者用事前印刷データＸＭＬをダウンロードします
    ''' </summary>
    ''' <param name="mailNo">Ｅメッセージ通番</param>
    ''' <param name="outputFileName">事前印刷ファイル出力パス</param>
    ''' <param name="dataCheckOnly">データのチェックのみか否か</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReceivePrePrint(ByVal mailNo As String, ByVal outputFileName As String,
                                   Optional ByVal dataCheckOnly As Boolean = False) As Boolean
        ' Demo mode writes nothing and reports success.
        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        ' Outside the Try, so a failure here propagates as DssEtaxCommunicationException.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            ' Same mail selection path: direct from the list, otherwise back to the list first.
            If Me.ScreenID = ConstScreenID090 Then
                ' メッセージボックス一覧
                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            Else
                ' ログイン完了後、メニュー画面
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()

                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            End If

            m_CLCResponse100 = Me.m_CLCComm.GetResponse

            'ステータスが"102"以外の場合
            If m_CLCResponse100.GetValue(ETAX_PRM_NAME_DTL_STATUS) <> "102" Then
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()
                Return False
            End If

            ' LastIndexOf below 1 covers the text being absent (-1) and found only at the start
            ' (0); both go back to the list with False.
            If m_CLCResponse100.GetValue(ETAX_PRM_NAME_DTL_RECV_LINK_NAME).LastIndexOf("お知らせ") < 1 Then
                'お知らせが表示されない(ダウンロードボタンの表示)
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()
                Return False
            End If

            If dataCheckOnly Then Return True

            ' XU00S100_4_1 loads the pre-print data, which SaveResponseXml writes out before
            ' XU00S240 reports the download.
            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_4_1", System.Reflection.Missing.Value)
            Call SendRequest()

            Me.m_CLCComm.SaveResponseXml(outputFileName)

            '事前印刷ファイルを取得した旨の通知
            m_CLCRequest240 = Me.m_CLCComm.CreateRequest("XU00S240", System.Reflection.Missing.Value)
            Call SendRequest()

            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
            Call SendRequest()

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 交付請求メールについて、交付申請データＸＭＬをダウンロードし、交付通知メールを参照した旨の通知を送信します
    ''' </summary>
    ''' <param name="mailNo">Ｅメッセージ通番</param>
    ''' <param name="outputFileName">交付データ出力ファイル名</param>
    ''' <param name="dataCheckOnly">データのチェックのみか否か</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReceiveShinseiCert(ByVal mailNo As String,
                                     ByVal outputFileName As String, Optional dataCheckOnly As Boolean = False) As Boolean
        ' Demo mode writes nothing and reports success.
        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        ' Outside the Try, so a failure here propagates as DssEtaxCommunicationException.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            ' Same mail selection path: direct from the list, otherwise back to the list first.
            If ScreenID = ConstScreenID090 Then
                ' メッセージボックス一覧より
                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            Else
                ' ログイン完了後、メニュー画面より
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()

                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            End If

            ' Kept in the 280 response field; the grant-request value must equal "1" to go on.
            m_CLCResponse280 = Me.m_CLCComm.GetResponse

            'データアクセス可能フラグが"1"以外の場合
            If m_CLCResponse280.GetValue(ETAX_PRM_NAME_DTL_KOFUSEKYU) <> ETSURANKAHI_PERMITTING Then
                '閲覧不許可(データ正常だが対象外)
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()
                Return False
            End If

            If dataCheckOnly Then
                '一括処理からきてるパターン　
                If ScreenID = ConstScreenID100 Then
                    '単体DLの前にログイン後のメニュー画面に戻り⇒交付請求メールへ選択するため戻る　仕方ない
                    m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                    Call SendRequest()
                End If
                Return True
            End If

            ' コンテンツ選択画面('SU00S100')は交付請求メールの場合、請求書コンテンツと交付請求データコンテンツの表示ができるため
            ' 請求書コンテンツをデフォルトとし、交付請求データコンテンツを選択する
            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_7", System.Reflection.Missing.Value)
            Call SendRequest()

            m_CLCResponse280 = Me.m_CLCComm.GetResponse
            Dim linkInfo As String = m_CLCResponse280.GetValue(ETAX_PRM_NAME_DTL_KOFUSEKYU_LINK_DL)
            ' A missing or empty link returns False without going back to the list, leaving the
            ' session on the content screen.
            If (Not linkInfo Is Nothing) AndAlso (linkInfo <> "") Then
                ' Downloads the data, then XU00S280_2 reports that the grant notice was viewed and
                ' XU00S100_6 returns to the list.
                Me.m_CLCComm.DownloadFile(linkInfo, outputFileName, Nothing)

                ' 交付通知メール表示（'XU00S100_8'を応用）
                m_CLCRequest280 = Me.m_CLCComm.CreateRequest("XU00S280_2", System.Reflection.Missing.Value)
                Call SendRequest()

                ' ログイン完了後、メニュー画面
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()

                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 通知書等受信メールの場合、メール一覧よりダウンロードを行います
    ''' </summary>
    ''' <param name="mailNo">Ｅメッセージ通番</param>
    ''' <param name="outputFileName">通知書データ等出力ファイル名</param>
    ''' <param name="dataCheckOnly">データのチェックのみか否か</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RecieveRiyoTsuchi(ByVal mailNo As String,
                                     ByVal outputFileName As String, Optional dataCheckOnly As Boolean = False) As Boolean
        ' Demo mode writes nothing and reports success.
        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        ' Outside the Try, so a failure here propagates as DssEtaxCommunicationException.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            ' Same mail selection path: direct from the list, otherwise back to the list first.
            If Me.ScreenID = ConstScreenID090 Then
                ' メッセージボックス一覧
                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            Else
                ' ログイン完了後、メニュー画面
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()

                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                Call SendRequest()
            End If

            ' Kept in the 290 response field; its notice value must equal "1" for the download to
            ' go ahead.
            m_CLCResponse290 = Me.m_CLCComm.GetResponse

            If m_CLCResponse290.GetValue(ETAX_PRM_NAME_DTL_TSUCHISYO) <> ETSURANKAHI_PERMITTING Then
                '通知書閲覧フラグが１でないときは以下の処理を行わない（帳票データ出力権限が無いor帳票の受信データなし）
                m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                Call SendRequest()
                Return False
            End If

            If dataCheckOnly Then
                If ScreenID = ConstScreenID100 Then
                    '単体DLの前にログイン後のメニュー画面に戻り⇒通知書等受信メールへ選択するため戻る　仕方ない
                    m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                    Call SendRequest()
                End If
                Return True
            End If

            ' コンテンツ選択画面
            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_9", System.Reflection.Missing.Value)
            Call SendRequest()

            Me.m_CLCComm.SaveResponseXml(outputFileName)

            '受信データダウンロード後の処理
            m_CLCRequest290 = Me.m_CLCComm.CreateRequest("XU00S290_2", System.Reflection.Missing.Value)
            Call SendRequest()

            ' ログイン完了後、メニュー画面
            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
            Call SendRequest()

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 共通メッセージ対応（セション接続時間切れ、認証エラー、更新確認、終了通知、ログアウト後の処理）
    ''' </summary>
    ''' <param></param>
    ''' <remarks></remarks>
    Public Sub CommonMsgProc()
        ' Demo mode sends nothing and clears the error fields.
        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Exit Sub
        End If
        Try
            ' Sends through Send directly instead of SendRequest, so ErrCode and ErrMessage from
            ' the notice are kept for the caller and only ScreenID changes.
            m_CLCRequest190 = Me.m_CLCComm.CreateRequest("XU00S190", System.Reflection.Missing.Value)
            ScreenID = m_CLCComm.Send
        Catch e As Exception
            ' タイムアウト
            Throw New DssEtaxCommunicationException("受付システムとの接続でエラーが発生しました。", e)
        End Try
    End Sub

    ''' <summary>
    ''' メッセージボックス閲覧認証(IC/証明書どちらでも)を行い、閲覧可の処理が１度以上成功していればTrueを返します
    ''' </summary>
    ''' <returns>閲覧可の処理が１度以上成功しているか否か</returns>
    ''' <remarks></remarks>
    Public Function ChkMessageBoxAuthority(ByVal icCardKbn As Boolean, ByVal cspName As String, ByVal certFilePath As String, ByVal passwd As String) As Boolean
        ' Demo mode marks the message box as authorized without any check.
        If Me.DemoFlg Then
            IsMessageBoxCertAri = MsgboxCert.CertAri
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Dim bln As Boolean = True
        ' Reset before the check, so any failure path below leaves the state NotCert.
        IsMessageBoxCertAri = DssEtaxCommunication.MsgboxCert.NotCert
        ' Outside the Try, so a failure here propagates as DssEtaxCommunicationException.
        If Me.ScreenID = ConstScreenID040 Then
            ' 電子証明書の登録・更新画面
            m_CLCRequest040 = Me.m_CLCComm.CreateRequest("XU00S040_3", System.Reflection.Missing.Value)
            m_CLCRequest040.SetParameter("sEcertFileSel", " ")
            Call SendRequest()
        End If

        Try
            If Me.ScreenID = ConstScreenID020 Then   ' ログイン後の画面
                ' Moves from the menu to the message box authority screens.
                m_CLCRequest020 = Me.m_CLCComm.CreateRequest("XU00S020_BUSINESS_13", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()

                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Call CommonMsgProc()
                        Me.ErrMessage = "タイムアウトしました。再度、実行してください。"
                        Return False
                    End If
                End If

                If Me.ScreenID = ConstScreenID190 Then
                    Call CommonMsgProc()
                    If Me.ScreenID = ConstScreenID020 Then
                        Select Case m_scr190Title
                            Case "確認中", "更新中", "初期登録エラー", "更新エラー"
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = m_scr190SubTitle
                                bln = False
                            Case "事前登録可能期間切れ"
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = "電子証明書の事前登録可能期間をすぎています。"
                                bln = False
                            Case Else
                                Me.ErrCode = constSetErr
                                Me.ErrMessage = m_scr190Title & vbCrLf & m_scr190SubTitle
                                bln = False
                        End Select

                        Return bln
                    End If
                End If
            End If

            ' Maintenance reached from any screen stops the check.
            If Me.ScreenID = ConstScreenID180 Then
                ' メンテ中
                Call MaintenanceProc()
                Return False
            End If

            '認証前にパスワード入力画面の遷移を行う
            If cspName = "JPKI Crypto Service Provider for Auth" Then
                m_CLCRequest760 = Me.m_CLCComm.CreateRequest("XU00S760", System.Reflection.Missing.Value)
                Call SendRequest()

                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Me.ErrMessage = "マイナンバーカード認証中にタイムアウトしました。再度、実行してください。"
                    End If
                    Return False
                End If

                m_CLCRequest770 = Me.m_CLCComm.CreateRequest("XU00S770", System.Reflection.Missing.Value)
                ' ScreenID comes from the check call's return value instead of a send, and
                ' SetServerErrInfo then judges that screen.
                ScreenID = m_CLCComm.MessageBoxAuthorityCheckWithICCard(cspName, Nothing)
                SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    ' Buffered because the two sends below go through SendRequest, which resets
                    ' ErrCode and ErrMessage; they are restored once the session is back on the
                    ' screen before the check.
                    Dim errCodeBuff As Integer = Me.ErrCode
                    Dim errMsgBuff As String = Me.ErrMessage

                    'ログイン後のコンテンツ選択画面を表示するためログイン後のコンテンツ選択画面を表示し、認証前の他処理画面に戻す

                    m_CLCRequest190 = Me.m_CLCComm.CreateRequest("XU00S190", System.Reflection.Missing.Value)
                    Call SendRequest()
                    m_CLCRequest760 = Me.m_CLCComm.CreateRequest("XU00S760_2", System.Reflection.Missing.Value)
                    Call SendRequest()

                    Me.ErrCode = errCodeBuff
                    Me.ErrMessage = errMsgBuff

                    Return False
                End If
            Else
                ' XU00S760_1 opens the certificate step for providers other than the one compared
                ' above.
                m_CLCRequest760 = Me.m_CLCComm.CreateRequest("XU00S760_1", System.Reflection.Missing.Value)

                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    If Me.ScreenID = ConstScreenID190 Then
                        Me.ErrMessage = "電子証明書認証中にタイムアウトしました。再度、実行してください。"
                    End If
                    Return False
                End If

                ' icCardKbn True checks through the card provider; False uses the certificate file
                ' and its password.
                If icCardKbn Then
                    m_CLCRequest770 = Me.m_CLCComm.CreateRequest("XU00S770", System.Reflection.Missing.Value)
                    ScreenID = m_CLCComm.MessageBoxAuthorityCheckWithICCard(cspName, Nothing)
                Else
                    m_CLCRequest770 = Me.m_CLCComm.CreateRequest("XU00S770", System.Reflection.Missing.Value)
                    ScreenID = m_CLCComm.MessageBoxAuthorityCheckWithCert(certFilePath, passwd, Nothing)
                End If


                SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    ' Same buffering as the card path: acknowledge the notice, go back with
                    ' XU00S760_2, then restore the check's error.
                    Dim errCodeBuff As Integer = Me.ErrCode
                    Dim errMsgBuff As String = Me.ErrMessage

                    'ログイン後のコンテンツ選択画面を表示するためログイン後のコンテンツ選択画面を表示し、認証前の他処理画面に戻す

                    m_CLCRequest190 = Me.m_CLCComm.CreateRequest("XU00S190", System.Reflection.Missing.Value)
                    Call SendRequest()
                    m_CLCRequest760 = Me.m_CLCComm.CreateRequest("XU00S760_2", System.Reflection.Missing.Value)
                    Call SendRequest()

                    Me.ErrCode = errCodeBuff
                    Me.ErrMessage = errMsgBuff

                    Return False
                End If
            End If

            ' Only reached when the check gave no server error; ReceiveMsg then allows refetching
            ' mail details.
            IsMessageBoxCertAri = DssEtaxCommunication.MsgboxCert.CertAri
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True

        Catch ex As Exception
            ' The exception message is appended after a blank line so the user sees its cause.
            Me.ErrCode = constServerErr
            Me.ErrMessage = "メッセージボックス閲覧認証中にシステムエラーが発生しました。" & vbCrLf & vbCrLf & ex.Message
            Return False
        End Try


    End Function

    ''' <summary>
    ''' 送信結果のダウンロードを行って処理を実行します
    ''' </summary>
    ''' <param name="saveFolder">ファイル保存フォルダ</param>
    ''' <param name="KomonsakiNo">顧問先納税者ID</param>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Private Function SaveImmediateInfo(ByVal saveFolder As String, Optional ByVal KomonsakiNo As String = "00000") As Boolean
        ' Always True on success; failures are thrown, never returned.
        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Return True
        End If

        Try
            Dim i As Integer
            Dim Koume As String() = Nothing
            Dim Value As String() = Nothing
            Dim res As CLCOMMUNICATIONLib.CLIHttpResponse
            Dim VarCount As Integer
            Dim VarFileName As String = ""

            ' The default "00000" means no client ID: five items are read; any other value reads
            ' six; both branches read the same current response.
            If KomonsakiNo = "00000" Then
                res = Me.m_CLCComm.GetResponse     '申請データ送信ファイル選択後の結果データ

                VarCount = 5
            Else
                res = Me.m_CLCComm.GetResponse     '顧問先納税者IDがあったら

                VarCount = 6
            End If

            ReDim Koume(VarCount - 1)
            ReDim Value(VarCount - 1)

            ' Reads each caption and value by index; the item captioned 受付番号 names the file, e.g.
            ' value " 12345 " in folder "C:\out" gives "C:\out\12345.TXT"; if no item has that
            ' caption the name stays empty and creating the file throws.
            For i = 0 To VarCount - 1
                Koume(i) = res.GetValue("項目見出し", i)
                Value(i) = res.GetValue("項目内容", i)

                If Koume(i) = "受付番号" Then
                    If saveFolder.EndsWith("\") Then
                        VarFileName = saveFolder & Trim(Value(i)) & ".TXT"
                    Else
                        VarFileName = saveFolder & "\" & Trim(Value(i)) & ".TXT"
                    End If
                End If
            Next

            If Not System.IO.File.Exists(VarFileName) Then
                Dim fs As IO.StreamWriter
                fs = System.IO.File.CreateText(VarFileName)
                fs.Close()
            End If

            ' Append is False, so an existing receipt file with the same number is overwritten, in
            ' Shift-JIS.
            Using sw As New System.IO.StreamWriter(VarFileName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                ' Written as an INI-style [即時通知] section with key=value lines, so the receipt can
                ' be read back with profile functions.
                sw.WriteLine("[即時通知]")
                sw.WriteLine("タイトル=" & Trim(res.GetValue(ETAX_PRM_NAME_DTL_TITLE)))
                sw.WriteLine("サブタイトル１=" & Trim(res.GetValue("サブタイトル１")))
                sw.WriteLine("サブタイトル２=" & Trim(res.GetValue("サブタイトル２")))
                sw.WriteLine("サブタイトル３=" & Trim(res.GetValue("サブタイトル３")))

                For i = 0 To VarCount - 1
                    sw.WriteLine("項目見出し_" & CStr(i) & "=" & Trim(Koume(i)))
                    sw.WriteLine("項目内容_" & CStr(i) & "=" & Trim(Value(i)))
                Next

                sw.WriteLine("ステータス=" & Trim(res.GetValue(ETAX_PRM_NAME_DTL_STATUS)))
                ' The number is written as given, including the default "00000".
                sw.WriteLine("納税者番号=" & KomonsakiNo)
                ' 書き込むファイルが既に存在している場合は、上書きする
            End Using

            '内部リストに送信前でファイル名をセットしておく
            ReDim Preserve m_ImmediateFiles(m_ImmediateFiles.Length)
            ' The ReDim above used the old length as the new upper bound, adding one slot; e.g.
            ' length 2 becomes 3 and the path lands at index 2.
            m_ImmediateFiles(m_ImmediateFiles.Length - 1) = VarFileName

            Return bln
        Catch e As Exception
            Throw New DssEtaxCommunicationException("受付システムとの接続でエラーが発生しました。", e)
        End Try

    End Function

    ''' <summary>
    ''' Every send except CommonMsgProc, MaintenanceProc and the authority checks goes through here;
    ''' it records the next screen and resets ErrCode and ErrMessage, so callers must call
    ''' SetServerErrInfo afterwards and buffer any error they want to keep across a send.
    ''' </summary>
    Private Sub SendRequest()
        Try
            ScreenID = Me.m_CLCComm.Send
            Me.ErrCode = constOK
            Me.ErrMessage = ""
        Catch e As Exception
            ' タイムアウト
            Throw New DssEtaxCommunicationException("受付システムとの接続でエラーが発生しました。", e)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises ErrCode for the screens and titles below; any other screen or title leaves
    ''' ErrCode as SendRequest or the caller left it.
    ''' </summary>
    Private Sub SetServerErrInfo()
        Try
            Select Case ScreenID
                ' Screen 010 means the server ended the session; SetMainMenu is the one caller
                ' that treats it as success.
                Case ConstScreenID010
                    ErrCode = constServerErr
                    ErrMessage = "ログアウトしました。受付システムへの処理を行う場合は、再度、ログインしてください。"

                ' Caches the notice response and its trimmed title and subtitle so the caller can
                ' choose messages after acknowledging it.
                Case ConstScreenID190
                    m_CLCResponse190 = Me.m_CLCComm.GetResponse

                    m_scr190Title = Trim(m_CLCResponse190.GetValue(ETAX_PRM_NAME_DTL_TITLE))
                    m_scr190SubTitle = Trim(m_CLCResponse190.GetValue(ETAX_PRM_NAME_DTL_SUB_TITLE))

                    Select Case m_scr190Title
                        Case "セションの接続時間切れ（タイムアウト）"
                            Me.ErrCode = constServerErr
                            Me.ErrMessage = "タイムアウトしました。"
                        Case "認証エラー"
                            Me.ErrCode = constServerErr
                            Me.ErrMessage = m_scr190Title & vbCrLf & m_scr190SubTitle
                        ' An update check sets only the message; ErrCode stays constOK after
                        ' SendRequest, so callers treat it as non-fatal and go on with
                        ' CommonMsgProc.
                        Case "更新確認"
                            Me.ErrMessage = m_scr190Title & vbCrLf & m_scr190SubTitle
                        Case "終了通知"
                            ' ログアウト
                            Me.ErrCode = constServerErr
                            Me.ErrMessage = m_scr190SubTitle
                        ' A notice titled with the mail detail section name is treated as a server
                        ' error showing title and subtitle.
                        Case MSGFILE_PRM_SECT_MAIL_DETAIL
                            Me.ErrCode = constServerErr
                            Me.ErrMessage = m_scr190Title & vbCrLf & m_scr190SubTitle
                    End Select
                ' Congestion and communication failure screens become server errors with fixed
                ' messages.
                Case ConstScreenID260
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "現在、混雑中の為、受付システムへアクセスできませんでした。しばらく待ってから、再度、実行してください。"

                Case ConstScreenID270
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "通信エラーが発生しました。受付システムへアクセスできませんでした。"
                Case Else
            End Select

        Catch e As Exception
            Throw New DssEtaxCommunicationException("受付システムとの接続でエラーが発生しました。", e)
        End Try

    End Sub

    ''' <summary>
    ''' Sends through Send directly, so earlier error values stay unless the next screen is 020 or
    ''' 190; in those two cases the response is cached and ErrCode becomes constServerErr, and the
    ''' maintenance message is set for any screen.
    ''' </summary>
    Private Sub MaintenanceProc()
        Try
            m_CLCRequest180 = Me.m_CLCComm.CreateRequest("XU00S180", System.Reflection.Missing.Value)
            ScreenID = m_CLCComm.Send

            Select Case ScreenID
                Case ConstScreenID020
                    ' ログイン後
                    m_CLCResponse020 = Me.m_CLCComm.GetResponse

                Case ConstScreenID190
                    ' サーバーエラー
                    m_CLCResponse190 = Me.m_CLCComm.GetResponse
            End Select
            If Me.ScreenID = ConstScreenID190 Then
                Me.ErrCode = constServerErr
            ElseIf Me.ScreenID = ConstScreenID020 Then
                Me.ErrCode = constServerErr
            End If
            Me.ErrMessage = "現在、受付システムでメンテナンス中です。"

        Catch e As Exception
            Throw New DssEtaxCommunicationException("受付システムとの接続でエラーが発生しました。", e)
        End Try
    End Sub

    ''' <summary>
    ''' メッセージボックス一覧からの戻り処理
    ''' </summary>
    ''' <returns>成功時True</returns>
    ''' <remarks></remarks>
    Public Function MsgBoxAfterProc() As Boolean

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        Try
            ' メッセージボックス一覧
            If Me.ScreenID = ConstScreenID090 Then
                m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090_2", System.Reflection.Missing.Value)
                Call SendRequest()
                Call SetServerErrInfo()
                If Me.ErrCode = constServerErr Then
                    Return False
                End If
                If (Me.ScreenID = ConstScreenID010 Or Me.ScreenID = ConstScreenID020) Then
                    Me.ErrCode = constOK
                    Me.ErrMessage = ""
                    Return True
                Else
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = ""
                    Return False
                End If
            End If
        Catch e As Exception
            Throw New DssEtaxCommunicationException("メッセージボックス後の画面遷移エラーが発生しました。", e)
        End Try

    End Function

    ''' <summary>
    ''' メール一覧の取得・操作を行います
    ''' </summary>
    ''' <param name="saveFolder">EメッセージXML保存フォルダ</param>
    ''' <param name="msgFlg">EメッセージXML取得要否</param>
    ''' <param name="maxMsgCount">EメッセージXML取得件数(数字を与えた場合のみ有効)</param>
    ''' <remarks></remarks>
    Private Function ReceiveMsg(ByVal saveFolder As String, ByVal msgFlg As Boolean,
                                   Optional ByVal maxMsgCount As Integer = 0, Optional loginRiyoshaID As String = "") As Boolean

        ' Stays True on the normal path; failures return False or throw.
        Dim bln As Boolean = True

        If Me.DemoFlg Then
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return True
        End If

        ' Assumes the newer list format until reading the browsability flag throws.
        m_EtsuranKahiTaioModule = True

        Try
            Dim i As Integer
            Dim mailNo As String
            Dim unreadFlg As String
            Dim oMsg As CLCOMMUNICATIONLib.CLIHttpResponse
            Dim filePath As String

            ' A trailing backslash is added so mail file names can be appended directly, e.g.
            ' "C:\msg" plus "001.txt" gives "C:\msg\001.txt".
            If Not saveFolder.EndsWith("\") Then saveFolder = saveFolder & "\"
            If Not System.IO.Directory.Exists(saveFolder) Then
                System.IO.Directory.CreateDirectory(saveFolder)
            End If

            ' The response of the last send, which GetMsgList's navigation left on the list.
            oMsg = Me.m_CLCComm.GetResponse

            ' The first display ID value, trimmed, decides whether the response is a usable list.
            Select Case oMsg.GetValue(ETAX_PRM_NAME_DTL_DISPLAY_ID, 0).Trim
                Case ConstScreenID090
                    ' メッセージボックス一覧
                Case ConstScreenID100
                    ' 納税確定通知の送信が済んでいない場合、ここに来る。
                    m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                    ' Goes back to the list; the loop below still reads oMsg, the response
                    ' captured before this send.
                    Call SendRequest()
                    If Me.ErrCode <> constServerErr Then
                        bln = True
                    Else
                        Return False
                    End If
                Case ConstScreenID030
                    ' 暗証番号の変更画面
                    m_CLCRequest030 = Me.m_CLCComm.CreateRequest("XU00S030_2", System.Reflection.Missing.Value)
                    ' Leaves the password screen, then reports that the list can't be reached
                    ' until the password has been changed.
                    Call SendRequest()

                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "遷移エラー" & vbCrLf & "（原因：暗証番号の変更を一度も実施していないため）"
                    Return False
                Case ConstScreenID250
                    ' 納税用確認番号の登録画面
                    m_CLCRequest250 = Me.m_CLCComm.CreateRequest("XU00S250_2", System.Reflection.Missing.Value)
                    ' Leaves the confirmation number screen, then reports that it must be
                    ' registered first.
                    Call SendRequest()

                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "遷移エラー" & vbCrLf & "（原因：納税用確認番号登録未実施のため）"
                    Return False
                Case Else
                    ' その他の場合、遷移不可エラー
                    Me.ErrCode = constServerErr
                    Me.ErrMessage = "遷移エラー"
                    Return False
            End Select

            ' NInt turns a missing or non-numeric count into 0, so the loop is skipped and the
            ' call returns True with no files written.
            Dim numData As Integer = NInt(oMsg.GetValue(ETAX_PRM_NAME_LST_NUM, 0))
            Dim cnt As Integer = 0
            Dim isTarget As Boolean

            For i = 0 To numData - 1
                ' maxMsgCount 0 means no limit; cnt counts only written mails, e.g. with limit 2
                ' and entries written, skipped, written, written, the loop stops before the fourth
                ' entry.
                If maxMsgCount > 0 And cnt >= maxMsgCount Then Exit For
                isTarget = True
                mailNo = oMsg.GetValue(ETAX_PRM_NAME_LST_MAIL_NO, i).Trim
                unreadFlg = oMsg.GetValue(ETAX_PRM_NAME_LST_UNREAD_FLG, i).Trim
                ' An entry without a mail number gets a uniquely named temp file in the folder and
                ' only the list section, since the detail request needs a number.
                If mailNo = "" Then
                    Dim lpBuffer As New StringBuilder(1024)
                    Call GetTempFileName(saveFolder, "eTx", 0, lpBuffer)
                    filePath = lpBuffer.ToString
                Else
                    ' Unread entries ("0") are always written; read entries are written only when
                    ' msgFlg is True and their file does not exist yet.
                    filePath = saveFolder & mailNo & ".txt"
                    If unreadFlg <> "0" Then
                        Dim exist As Boolean = System.IO.File.Exists(filePath)
                        If Not msgFlg OrElse exist Then
                            isTarget = False
                        End If

                        ' With message box authority, an existing file lacking the detail section
                        ' is written again even when msgFlg is False, so details missed earlier
                        ' are filled in.
                        If IsMessageBoxCertAri = DssEtaxCommunication.MsgboxCert.CertAri Then
                            '証明書ありの場合のみ処理
                            '１回ダウンロードすれば、通信しないでも詳細取得
                            If exist Then
                                Dim sectNames As List(Of String) = GetSectionNames(filePath)
                                If Not sectNames.Any(Function(s) s = MSGFILE_PRM_SECT_MAIL_DETAIL) Then
                                    isTarget = True
                                End If
                            End If
                        End If
                    End If
                End If
                If isTarget Then
                    ' Each value is written through the profile API, which creates the file and
                    ' section as needed; the unread flag "0" is stored as 未 and any other value as
                    ' 既.
                    Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_MAIL_NO, mailNo, filePath)
                    Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_UNREAD_FLG,
                                    IIf(unreadFlg = "0", "未", "既"), filePath)
                    Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_STORE_DATE, oMsg.GetValue(ETAX_PRM_NAME_LST_STORE_DATE, i).Trim, filePath)
                    Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_ACCEPT_DATE, oMsg.GetValue(ETAX_PRM_NAME_LST_ACCEPT_DATE, i).Trim, filePath)
                    Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_ACCEPT_NO, oMsg.GetValue(ETAX_PRM_NAME_LST_ACCEPT_NO, i).Trim, filePath)
                    Try
                        ' When the list carries no accept status, GetValue throws and an empty
                        ' value is stored instead.
                        Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_ACCEPT_STATUS, oMsg.GetValue(ETAX_PRM_NAME_LST_ACCEPT_STATUS, i).Trim, filePath)
                    Catch ex As Exception
                        '署名更新対応される前にＤＬしたＥメッセージには受付ステータスが無い
                        Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_ACCEPT_STATUS, "", filePath)
                    End Try
                    Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_PROCEDURE_NAME, oMsg.GetValue(ETAX_PRM_NAME_LST_PROCEDURE_NAME, i).Trim, filePath)
                    Call SetIni(MSGFILE_PRM_SECT_MSGBOX_LIST, ETAX_PRM_NAME_LST_TAXPAYER_NAME, oMsg.GetValue(ETAX_PRM_NAME_LST_TAXPAYER_NAME, i).Trim, filePath)
                    ' Defaults to "1"; an empty value also becomes "1", and when GetValue throws
                    ' the flag stays "1" and the module flag turns False.
                    Dim browsabilityFlag As String = ETSURANKAHI_PERMITTING
                    Try
                        browsabilityFlag = oMsg.GetValue(ETAX_PRM_NAME_LST_BROWSABILITY_FLAG, i).Trim
                        If String.IsNullOrEmpty(browsabilityFlag) Then
                            browsabilityFlag = ETSURANKAHI_PERMITTING
                        End If
                    Catch ex As Exception
                        ' 対応前は閲覧停止機能が無いので必ず閲覧可
                        m_EtsuranKahiTaioModule = False
                    End Try

                    '証明書無でメール詳細閲覧可否フラグが無いときは、以降の処理は行わない
                    '証明書がないときに、CLCOMMUNICATION10.50.ocxのSD00S010～取得処理が
                    '成功しても、SD00S090がメールの情報を読み込んでるため、処理が成功する
                    'そのためスキップしてもファイル上の状態が更新されていないため、
                    'CLCOMMUNICATION10.58.ocxでは、毎回、メールに接続しに行っている

                    If mailNo <> "" _
                        AndAlso browsabilityFlag = ETSURANKAHI_PERMITTING Then
                        ' Details are fetched only for entries with a number whose flag is "1";
                        ' XU00S090 selects the mail by its number.
                        m_CLCRequest090 = Me.m_CLCComm.CreateRequest("XU00S090", System.Reflection.Missing.Value)
                        Me.m_CLCRequest090.SetParameter("objSel", mailNo)
                        Call SendRequest()

                        If Me.ErrCode = constServerErr Then
                            Return False
                        Else

                            Dim sdHtml As CLCOMMUNICATIONLib.CLIHttpResponse
                            ' The detail response of the selected mail; its values are copied into
                            ' the detail section of the same file.
                            sdHtml = Me.m_CLCComm.GetResponse

                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_DTL_DISPLAY_ID, sdHtml.GetValue(ETAX_PRM_NAME_DTL_DISPLAY_ID, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_DTL_TITLE, sdHtml.GetValue(ETAX_PRM_NAME_DTL_TITLE, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_DTL_SUB_TITLE, sdHtml.GetValue(ETAX_PRM_NAME_DTL_SUB_TITLE, 0), filePath)

                            ' The item count is converted to Integer on assignment and written
                            ' back as text; each item's caption, value and value type follow with
                            ' "_" and the index appended.
                            Dim cntFukugou As Integer = sdHtml.GetValue(ETAX_PRM_NAME_DTL_ITEM_COUNT, 0)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_ITEM_COUNT, CStr(cntFukugou), filePath)
                            For j As Integer = 0 To cntFukugou - 1
                                Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_DTL_ITEM_CAPTION & "_" & j, sdHtml.GetValue(ETAX_PRM_NAME_DTL_ITEM_CAPTION, j), filePath)
                                Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_DTL_ITEM_VALUE & "_" & j, sdHtml.GetValue(ETAX_PRM_NAME_DTL_ITEM_VALUE, j), filePath)
                                Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_DTL_ITEM_VALUE_TYPE & "_" & j, sdHtml.GetValue(ETAX_PRM_NAME_DTL_ITEM_VALUE_TYPE, j), filePath)

                            Next

                            ' The second item group is stored the same way under its own count and
                            ' keys.
                            Dim cntMpn As Integer = sdHtml.GetValue(ETAX_PRM_NAME_MPT_ITEM_COUNT, 0)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_MPT_ITEM_COUNT, CStr(cntMpn), filePath)
                            For j As Integer = 0 To cntMpn - 1
                                Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_MPT_ITEM_CAPTION & "_" & j, sdHtml.GetValue(ETAX_PRM_NAME_MPT_ITEM_CAPTION, j), filePath)
                                Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_MPT_ITEM_VALUE & "_" & j, sdHtml.GetValue(ETAX_PRM_NAME_MPT_ITEM_VALUE, j), filePath)
                                Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                            ETAX_PRM_NAME_MPT_ITEM_VALUE_TYPE & "_" & j, sdHtml.GetValue(ETAX_PRM_NAME_MPT_ITEM_VALUE_TYPE, j), filePath)
                            Next

                            ' The remaining single values are read at index 0 and stored under
                            ' their own key names.
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_TAX_MSG, sdHtml.GetValue(ETAX_PRM_NAME_DTL_TAX_MSG, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_TAX_BTN_YES, sdHtml.GetValue(ETAX_PRM_NAME_DTL_TAX_BTN_YES, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_TAX_BTN_NO, sdHtml.GetValue(ETAX_PRM_NAME_DTL_TAX_BTN_NO, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_TAX_LINK_YES, sdHtml.GetValue(ETAX_PRM_NAME_DTL_TAX_LINK_YES, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_TAX_LINK_NO, sdHtml.GetValue(ETAX_PRM_NAME_DTL_TAX_LINK_NO, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_RECV_CAPTION, sdHtml.GetValue(ETAX_PRM_NAME_DTL_RECV_CAPTION, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_RECV_MSG, sdHtml.GetValue(ETAX_PRM_NAME_DTL_RECV_MSG, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_RECV_LINK_NAME, sdHtml.GetValue(ETAX_PRM_NAME_DTL_RECV_LINK_NAME, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_RECV_LINK_INFO, sdHtml.GetValue(ETAX_PRM_NAME_DTL_RECV_LINK_INFO, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_SEND_MSG, sdHtml.GetValue(ETAX_PRM_NAME_DTL_SEND_MSG, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_SEND_LINK_NAME, sdHtml.GetValue(ETAX_PRM_NAME_DTL_SEND_LINK_NAME, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_SEND_LINK_INFO, sdHtml.GetValue(ETAX_PRM_NAME_DTL_SEND_LINK_INFO, 0), filePath)
                            Call SetIni(MSGFILE_PRM_SECT_MAIL_DETAIL,
                                        ETAX_PRM_NAME_DTL_STATUS, sdHtml.GetValue(ETAX_PRM_NAME_DTL_STATUS, 0), filePath)

                            sdHtml = Nothing

                            ' メールの閲覧が失敗する場合があるようなので、更新する。
                            m_CLCRequest100 = Me.m_CLCComm.CreateRequest("XU00S100_6", System.Reflection.Missing.Value)
                            ' Returns to the list so the next XU00S090 selection starts from
                            ' there.
                            Call SendRequest()

                            If Me.ErrCode = constServerErr Then
                                Return False
                            End If
                        End If
                    End If
                    ' Counts every written entry, including those without a detail fetch, so
                    ' maxMsgCount limits written files.
                    cnt += 1
                End If

            Next

            ' Clears the error fields once the loop finishes.
            Me.ErrCode = constOK
            Me.ErrMessage = ""
            Return bln

        Catch e As Exception
            Throw New DssEtaxCommunicationException("受付システムとの接続でエラーが発生しました。", e)
        End Try

    End Function

    ''' <summary>
    ''' クライアント環境ファイル(CLCommunication.ini)を読み込みます
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub readServerPath()
        ' The ini file must sit next to the executable; a missing file stops construction with an
        ' exception.
        Dim iniFilePath As String = System.Windows.Forms.Application.StartupPath & "\" & "CLCommunication.ini"

        If Not System.IO.File.Exists(iniFilePath) Then
            Throw New DssEtaxCommunicationException("CLCommunication.iniが存在しません。")
        End If

        ' The full ini file path is what the CLC object receives through this property.
        Me.m_CLCComm.AttestationUrl = iniFilePath
    End Sub

    ''' <summary>
    ''' Never throws: null or empty gives 0, and parse failures are caught and also give 0, e.g.
    ''' "12" gives 12 while "1a" or a value beyond the Integer range gives 0.
    ''' </summary>
    Public Function NInt(ByVal Value As String) As Integer
        Dim ret As Integer
        Try
            If String.IsNullOrEmpty(Value) Then
                ret = 0
            Else
                ret = Integer.Parse(Value)
            End If
            Return ret
        Catch ex As Exception
            ret = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the API's result, nonzero on success and 0 on failure; the callers here ignore it.
    ''' </summary>
    Public Function SetIni(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal FileName As String) As Integer
        Return WritePrivateProfileString(Section, Key, Value, FileName)
    End Function

    Private Function GetSectionNames(ByVal fileName As String) As List(Of String)
        ' 1024 null characters are the buffer the API fills with null-separated section names.
        Dim retbuff = New String(ChrW(&H0), 1024)
        GetPrivateProfileSectionNames(retbuff, retbuff.Length, fileName)
        ' Splitting on null and dropping empty parts keeps just the names, e.g. "A", "B" and the
        ' trailing nulls give a list of A and B.
        Return retbuff.Split(New Char() {ChrW(&H0)}).Where(Function(s) Not String.IsNullOrEmpty(s)).ToList
    End Function


End Class

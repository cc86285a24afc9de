''' <summary>
''' アプリケーションで使用するメッセージの出力を行う
''' </summary>
''' <remarks></remarks>
Public Class DssMessageDialog

#Region "hiden"
    ' Messageタイトル情報格納用引数
    Private m_Message As String             ' メッセージ内容
    ''' <summary>
    ''' These fields carry state from ShowMessage through SelectMsgType to SettingMessageBox and are
    ''' overwritten on each call before use.
    ''' </summary>
    Private m_Caption As String             ' タイトル
    Private m_Button As MessageBoxButtons   ' ボタン
    Private m_Icon As MessageBoxIcon        ' アイコン
    ''' <summary>
    ''' Each ShowMessage overwrites all four arguments, and omitted ones become empty strings.
    ''' </summary>
    Private m_Arg1 As String                ' 可変文字１
    Private m_Arg2 As String                ' 可変文字２
    Private m_Arg3 As String                ' 可変文字３
    Private m_Arg4 As String                ' 可変文字４
#End Region

#Region "New"
    ''' <summary>
    ''' デフォルトVB ｺﾝｽﾄﾗｸﾀ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' メッセージBOXの表示
    ''' </summary>
    ''' <param name="Id">出力したいダイアログのメッセージ番号</param>
    ''' <param name="Arg1">動的文字１（省略可能）</param>
    ''' <param name="Arg2">動的文字２（省略可能）</param>
    ''' <param name="Arg3">動的文字３（省略可能）</param>
    ''' <param name="Arg4">動的文字４（省略可能）</param>
    ''' <returns>押下されたボタンの型</returns>
    ''' <remarks></remarks>
    Public Function ShowMessage(ByVal Id As String, Optional ByVal Arg1 As String = "", Optional ByVal Arg2 As String = "", Optional ByVal Arg3 As String = "", Optional ByVal Arg4 As String = "") As DialogResult
        ' 引数の設定
        m_Arg1 = Arg1
        m_Arg2 = Arg2
        m_Arg3 = Arg3
        m_Arg4 = Arg4
        Dim result As DialogResult

        ' The flag is raised while a box is open and cleared in Finally, so it returns to False
        ' even when parsing or display throws.
        AppMain.isDisplayDialog = True

        ' MSG種別の選択/ダイアログ生成
        Try
            Dim targetId As MSG_ID
            ' Id may be the member name or its number as text, since Enum.Parse accepts "ID_007"
            ' or "7"; an unknown name throws into the Catch, while an undefined number such as
            ' "99" parses and reaches Case Else.
            targetId = CType([Enum].Parse(GetType(MSG_ID), Id), MSG_ID)
            SelectMsgType(targetId)
            ' Shows the box with the caption, buttons and icon chosen by SettingMessageBox, so the
            ' result is OK or Cancel for select messages and OK for the others.
            result = MessageBox.Show(m_Message, m_Caption, m_Button, m_Icon)
        Catch ex As Exception
            '蓋(メッセージIDの取得に失敗した場合)
            MessageBox.Show(ex.Message)
        Finally
            AppMain.isDisplayDialog = False
        End Try

        ' If the Catch ran, result was never assigned, so the caller receives DialogResult.None,
        ' not the button pressed on the fallback box.
        Return result
    End Function


    ''' <summary>
    ''' MSG種別の選択
    ''' </summary>
    ''' <param name="id">出力したいダイアログのメッセージID</param>
    ''' <remarks></remarks>
    Private Sub SelectMsgType(ByVal id As MSG_ID)
        ' Every Case, including Case Else, assigns type before SettingMessageBox is called.
        Dim type As MSG_TYPE

        ' 出力するメッセージと、メッセージ種別の選択
        Select Case id
            ' Error IDs 000, 007, 014, 015 and 018 show m_Arg1 in parentheses on a second line as
            ' detail.
            Case MSG_ID.ID_000
                m_Message = "システムエラーが発生しました。" & vbCrLf & "(" & m_Arg1 & ")"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_001
                m_Message = "申請ファイルを送信します。よろしいですか？"
                type = MSG_TYPE.TYPE_SELECT

            Case MSG_ID.ID_002
                m_Message = "アプリケーションを終了します。"
                type = MSG_TYPE.TYPE_SELECT

            Case MSG_ID.ID_003
                m_Message = "申請ファイルに電子署名を添付しました。"
                type = MSG_TYPE.TYPE_CONFIRM

            Case MSG_ID.ID_004
                m_Message = "国税庁受付システムへ入力した内容を登録します。よろしいですか？"
                type = MSG_TYPE.TYPE_SELECT

            Case MSG_ID.ID_005
                m_Message = "未入力の項目があります。入力後、再度登録ボタンを押してください。"
                type = MSG_TYPE.TYPE_CONFIRM

            Case MSG_ID.ID_006
                m_Message = "登録に成功しました。"
                type = MSG_TYPE.TYPE_CONFIRM

            Case MSG_ID.ID_007
                m_Message = "国税庁受付システムへのログインに失敗しました。" & vbCrLf & "(" & m_Arg1 & ")"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_008
                m_Message = "国税庁受付システムからログアウトします。よろしいですか？"
                type = MSG_TYPE.TYPE_SELECT

            Case MSG_ID.ID_009
                ' The only message that uses two arguments: m_Arg1 is the ID currently logged in
                ' and m_Arg2 the one to switch to, each quoted with spaces.
                m_Message = "現在、利用者識別番号 ' " & m_Arg1 & " ' で国税庁受付システムにログイン中です。" & vbCrLf & "ログアウトし、 ' " & m_Arg2 & " ' で再ログインしますか？"
                type = MSG_TYPE.TYPE_SELECT

            Case MSG_ID.ID_010
                ' The caller supplies the whole text, so an omitted Arg1 gives an empty error box;
                ' ID_023 and ID_024 work the same way as a confirm box and an error box.
                m_Message = m_Arg1
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_011
                ' IDs 011, 012, 013, 019 and 020 append m_Arg1 after a blank line, padded with a
                ' space on each side.
                m_Message = "定義ファイルが存在しません。" & vbCrLf & vbCrLf & " " & m_Arg1 & " "
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_012
                m_Message = "実行環境定義ファイルを新規に作成します。" & vbCrLf & vbCrLf & " " & m_Arg1 & " "
                type = MSG_TYPE.TYPE_CONFIRM

            Case MSG_ID.ID_013
                m_Message = "選択したファイルは、電子申請のデータ形式ではありません。" & vbCrLf & "ゆりかご倶楽部で作成したものか、確認してください。" & vbCrLf & vbCrLf & " " & m_Arg1 & " "
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_014
                m_Message = "電子証明書情報の取得に失敗しました。" & vbCrLf & "(" & m_Arg1 & ")"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_015
                m_Message = "署名添付に失敗しました。" & vbCrLf & "(" & m_Arg1 & ")"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_016
                m_Message = "利用者識別番号等通知書の取得に失敗しました。"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_017
                m_Message = "電子申請等証明書の取得に失敗しました。"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_018
                m_Message = "申請ファイル送信処理でエラーが発生しました。" & vbCrLf & "(" & m_Arg1 & ")"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_019
                m_Message = "選択したファイルは、未対応の様式を含んでいます。" & vbCrLf & vbCrLf & " " & m_Arg1 & " "
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_020
                m_Message = "選択したファイルは、電子申請のデータ形式ではありません。" & vbCrLf & vbCrLf & " " & m_Arg1 & " "
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_021
                m_Message = "署名添付をした未送信のファイルがあります。" & vbCrLf & "新規にファイルを指定しますか？"
                type = MSG_TYPE.TYPE_SELECT

            Case MSG_ID.ID_022
                m_Message = "ヘルプが表示できません。"
                type = MSG_TYPE.TYPE_ERROR

            Case MSG_ID.ID_023
                m_Message = m_Arg1
                type = MSG_TYPE.TYPE_CONFIRM

            Case MSG_ID.ID_024
                m_Message = m_Arg1
                type = MSG_TYPE.TYPE_ERROR

            ' Reached only by numeric IDs outside 0 to 24, since unknown names already fail in
            ' Enum.Parse.
            Case Else
                m_Message = "MSG_IDが不正です。"
                type = MSG_TYPE.TYPE_ERROR
        End Select

        ' メッセージボックスの設定
        Call SettingMessageBox(type)
    End Sub

    ''' <summary>
    ''' メッセージボックスの設定
    ''' </summary>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Private Sub SettingMessageBox(ByVal type As MSG_TYPE)

        ' Select messages get OK/Cancel with a Question icon, confirm messages get OK with
        ' Information, and error messages get OK with Stop.
        Select Case type
            Case MSG_TYPE.TYPE_SELECT
                m_Caption = "選択"                          ' タイトル
                m_Button = MessageBoxButtons.OKCancel       ' ボタン
                m_Icon = MessageBoxIcon.Question            ' アイコン
            Case MSG_TYPE.TYPE_CONFIRM
                m_Caption = "確認"                          ' タイトル
                m_Button = MessageBoxButtons.OK             ' ボタン
                m_Icon = MessageBoxIcon.Information         ' アイコン
            Case MSG_TYPE.TYPE_ERROR
                m_Caption = "エラー"                        ' タイトル
                m_Button = MessageBoxButtons.OK             ' ボタン
                m_Icon = MessageBoxIcon.Stop                ' アイコン
            ' Unreachable from SelectMsgType, which only passes the three defined values; if
            ' thrown, it would land in ShowMessage's Catch.
            Case Else
                ' 例外発生
                Throw New Exception("MSG_TYPEが不正です。")
        End Select

    End Sub
#End Region

#Region "Enum"
    ''' <summary>
    ''' メッセージID番号定数
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MSG_ID
        ''' <summary>
        ''' Each value equals its numeric suffix, so "5" and "ID_005" select the same message in
        ''' ShowMessage.
        ''' </summary>
        ID_000 = 0
        ID_001 = 1
        ID_002 = 2
        ID_003 = 3
        ID_004 = 4
        ID_005 = 5
        ID_006 = 6
        ID_007 = 7
        ID_008 = 8
        ID_009 = 9
        ID_010 = 10
        ID_011 = 11
        ID_012 = 12
        ID_013 = 13
        ID_014 = 14
        ID_015 = 15
        ID_016 = 16
        ID_017 = 17
        ID_018 = 18
        ID_019 = 19
        ID_020 = 20
        ID_021 = 21
        ID_022 = 22
        ID_023 = 23
        ID_024 = 24
    End Enum

    ''' <summary>
    ''' メッセージ種別定数
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MSG_TYPE
        ''' <summary>
        ''' TYPE_SELECT is the only kind with a Cancel button, so only those messages can return
        ''' DialogResult.Cancel.
        ''' </summary>
        TYPE_SELECT = 0
        TYPE_CONFIRM = 1
        TYPE_ERROR = 2
    End Enum

#End Region


End Class

''' <summary>
''' アプリケーションの開始処理
''' </summary>
Public Module AppMain

    ''' <summary>メインフォーム</summary>
    Public MainForm As frmDssMain
    ''' <summary>モーダルダイアログ表示中フラグ</summary>
    Public isDisplayDialog As Boolean = False

    ''' <summary>
    ''' メイン処理。起動引数のファイルはメインフォームにドロップされたファイルとして扱う
    ''' </summary>
    <STAThread()>
    Public Sub Main(ByVal args As String())
        ' Visual styles and the text rendering default have to be set before any form is created,
        ' so they come before the main form is built.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        MainForm = New frmDssMain
        If args.Length > 0 Then
            ' Only the first argument is used, and it is passed on as if it had been dropped on
            ' the window; any further arguments are ignored.
            MainForm.dropCertFile = args(0)
        End If
        Application.Run(MainForm)
    End Sub

End Module

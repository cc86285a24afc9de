''' <summary>
''' The e-Tax jobs of the main and message windows (4, 5, 6, 9 to 13, 15) and the calls of
''' DssEtaxCommunication that no screen makes yet (16), against the reception-system stand-in.
''' Sample accounts: taxpayer 2300000000000001 / zeimu2300, tax accountant 1200000000000002 /
''' zeiri1200, new taxpayer without a registered certificate 2300000000000003 / shinki2300.
''' </summary>
Public Class EtaxCommunicationTests
    Implements IDisposable

    ''' <summary>
    ''' These are the three user IDs of the sample accounts; the passwords are given at each call
    ''' rather than kept here.
    ''' </summary>
    Private Const Taxpayer As String = "2300000000000001"
    Private Const Accountant As String = "1200000000000002"
    Private Const NewUser As String = "2300000000000003"
    ''' <summary>A self-signed certificate with its key (PKCS#12, password test1234, valid until 2076).</summary>
    Private Const TestP12 As String = "MIIGAQIBAzCCBccGCSqGSIb3DQEHAaCCBbgEggW0MIIFsDCCAq8GCSqGSIb3DQEHBqCCAqAwggKcAgEAMIIClQYJKoZIhvcNAQcBMBwGCiqGSIb3DQEMAQMwDgQIkiEvwrup13ICAggAgIICaCZPt+mGOZh9LmaH9cR7y+IT2V3Grjf1wyvIJ5cuJT+78gsZN+d2WpElcE9W0fNrtWV0eSo8NkL/5UURU1NhyYcnmNmbGqHHwhXRFniE1Ox/JGEDFqgx0WPrJo07S0JaEg1ZCcsvsaZskj0kVN3u45DLXG9Rt2qEIcunJEUp91Q/AmSzfg/Ok+ylY2pnnJNBU7N0ZZl4PNe5K36cUuvlxh5HlWSTWmuHwIsOcEgfudG4kJlWymnCQf1p9JPHML4NGDchTL0EBFIQ77V3ww8AGrMeyIRR/RicseJQA9uf+XhutAz09QIq1rZUJN1YSABzBlDt5ONHjx8UZ7X3zB1RmiEOLP3dLEQKCOw9of5eWL2DuFRgYTNXzVPDrWMcGpJ+LxB1/cp5XkHxG7cq3zrC+e5oh6dsT7GcTEmZ0qts1RuHARDopv/QqUf9eev8jEnJbDFTTyIdBfdyfkGq5uyR2TvRmwgfTilwgh1SK/Bw9U/6tQ23z+ZoKe7sw09ImK7LjOkjAEHK7vWQiSKCfHx8UXjy/Y5zJP1Ru2l+RrkMJ6tMUDD4s1XXxIZFkDGKYtmJmQ2C3f0YXhS7nlOTrHsy6giizN+YZsd8XQHS04e2PnCfMyCtljDiWAh1cTyc4ArU6uwX11E2d8Gm1CzinXJRUDQa0WhYmDf5Ne6hggj/W6akaHo2zDxn5v/RsgtQ5xzRB8iD+5VQ6QlWARzTikKoyt4cRTY7GnXPwhAtImQLNK1l0PSZeXFJpiBhRMFrZVEiJtKYYq0G7/aCvzjU1A0b643Xg9RhA79/ISFENJKGoWssRVCTA9otNlkwggL5BgkqhkiG9w0BBwGgggLqBIIC5jCCAuIwggLeBgsqhkiG9w0BDAoBAqCCAqYwggKiMBwGCiqGSIb3DQEMAQMwDgQIP7CS6DGEGfECAggABIICgEzqXrV4dT1e2vjGNuAkh+XjHXzV10nSzZ1YDW52fg4sT3OMIMy/JSdk1UJYp6E+hfaYzUMYRjSn5nxS2Bz3ujkntrPxoreNw+rief8g3veYtmmpa4i01F97EOGe9O2jD79WYVF88KNNI5j8gRUAKEG15shx4lCHkLX7hv8xeuhUb8v/ZPgZ4Im3ZWzykfcaP6jx56Xjmwd1zGIUQvo1K/rCkUx0k6Gugz7miIGqdDuysiAHUQwGSefP5SmvTcEnncbVdR4KHUD5jfKdxhomQb8Se3+46SFAJpXKq6LF2AQ+Xmr4iobJYqZGgFnMCGcjJdMklNoRhReOGUimkZK1T0jLU6clvcqJOcJCsLZeXqItOm2pzDjZchGk6cXxqRQSQvLuJxzZFHciAXvIdawCCyDoLt4lOTmkQhcZM8etcH1g3kyEBbYfaOLQ5VHeN6C8jei772nXk1kx/ejYkVzc+oB7GDdnlQMU9L5dzXZd7r3sar4kZO/aj4WPpUcnSGgJ9Q6ArvfKUIQ27VLhmibo/7JAXFRNDy2RC9xdPa4DPsE3D4Cs5v0iaHk5HJ2cM7w/eni/DpsV29/fMAHZGzNu4OXmCDD9wRhMnIfCBohycuqa6H3WG+VGFr87OLaVcZjIewe97KqQqicIS7px4GVugaEQzyP6m/zGRG5TVeKyJ5ivOeQhjXBKdBzKCOCHlr1va4jAGaypSCbP9rj+QvTpAoPhMQTBjc+SiIPG+VnkPo+KIjNouw1w6CLY+fXztRHcdg2pFc5/bxzdHN/yEBottQHCfITDIc77SriOuAY7eZjqOriqsTi/cTp8/plfy2xMG/wESpQaMMKdMdH+jmc5w2YxJTAjBgkqhkiG9w0BCRUxFgQU/EXo0UMNDciepXRxRXbyTKeyHSowMTAhMAkGBSsOAwIaBQAEFNdLJmlmiNCk5HXQQPpvcsY1zwihBAg/UuZ0SpdFIwICCAA="
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own work folder for the
    ''' XTX and certificate files it writes.
    ''' </summary>
    Private ReadOnly work As String = NewWorkFolder()
    ''' <summary>
    ''' Supplies the message folder and the receipt folder for a user ID; Box and the constructor
    ''' both use it.
    ''' </summary>
    Private ReadOnly paths As New DssGetPath
    ''' <summary>
    ''' The per-user data of the reception system; the tests read account.xml from here, and the
    ''' demo-mode test checks that the folder is never created.
    ''' </summary>
    Private ReadOnly data As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "etax-reception")
    ''' <summary>
    ''' The card test writes a PKCS#12 file here so that ChkMessageBoxAuthority finds a card;
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly card As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ICCard", "JPKI Crypto Service Provider for Auth.p12")

    Public Sub New()
        ' Each test starts from the stand-in's sample data (copied anew on first use) and empty
        ' message folders.
        For Each folder As String In {data, Box(Taxpayer), Box(Accountant), paths.GetResBoxFolderPath(Taxpayer).Replace("\", "/")}
            ' A recursive delete also removes the mails and receipts an earlier test left behind,
            ' and a folder that does not exist yet is skipped.
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        ' Deleting the local ini drops settings such as etaxdemo=Y that the demo-mode test writes,
        ' so they cannot carry over into the next test.
        If File.Exists(LocalIniPath()) Then File.Delete(LocalIniPath())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose runs after every test, so the card file is gone before the next one and no other
        ' test sees an inserted card.
        If File.Exists(card) Then File.Delete(card)
        CloseMainWindow()
    End Sub

    Private Function Box(ByVal id As String) As String
        ' Backslashes become slashes so the path also works where / is the only separator; on
        ' Windows both separators are accepted.
        Return paths.GetMSGBoxFolderPath(id).Replace("\", "/")
    End Function

    Private Shared Function ReadSjis(ByVal filePath As String) As String
        ' Code page 932 is Shift-JIS; reading the mail and receipt files with it lets the Japanese
        ' keys such as 内容_未読フラグ match.
        Return File.ReadAllText(filePath, Text.Encoding.GetEncoding(932))
    End Function

    Private Shared Function LoggedIn(ByVal id As String, ByVal password As String) As DssEtaxCommunication
        Dim etax As New DssEtaxCommunication
        ' SetMainMenu has to succeed before Login. ErrMessage is passed as the assertion message,
        ' so a failed login shows its reason.
        Assert.True(etax.SetMainMenu(id))
        Assert.True(etax.Login(id, password), etax.ErrMessage)
        Return etax
    End Function

    ''' <summary>An XTX of the sample procedure, by default with a signature element.</summary>
    Private Function Xtx(Optional ByVal signature As String = "<dsig:Signature xmlns:dsig=""http://www.w3.org/2000/09/xmldsig#""/>") As String
        ' The same file is rewritten on each call, so the latest signature argument wins; an empty
        ' signature gives the unsigned file that SetData refuses.
        Dim filePath As String = Path.Combine(work, "RSH0010.xtx")
        File.WriteAllText(filePath, "<?xml version=""1.0"" encoding=""UTF-8""?><DATA id=""DATA""><RSH0010 id=""RSH0010""><CONTENTS><IT>" &
                          "<NOZEISHA_ID>" & Taxpayer & "</NOZEISHA_ID><NOZEISHA_NM>国税　太郎</NOZEISHA_NM></IT><KOA020/></CONTENTS></RSH0010>" & signature & "</DATA>")
        Return filePath
    End Function

    ''' <summary>The test certificate written as PKCS#12 with the given password, or as a certificate only.</summary>
    Private Function CertificateFile(ByVal name As String, ByVal password As String, Optional ByVal certOnly As Boolean = False) As String
        ' The key is loaded as exportable so that Export can write it again, with another password
        ' or as a certificate alone.
        Dim cert As New Security.Cryptography.X509Certificates.X509Certificate2(Convert.FromBase64String(TestP12), "test1234", Security.Cryptography.X509Certificates.X509KeyStorageFlags.Exportable)
        Dim filePath As String = Path.Combine(work, name)
        ' name may already be a full path, as the card path is; Path.Combine then returns it
        ' unchanged, and its folder is created here.
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        ' With certOnly set, only the certificate is written, without the key, as the registration
        ' test uses it. Otherwise the key goes in under the given password, which is empty for the
        ' card file.
        File.WriteAllBytes(filePath, If(certOnly, cert.Export(Security.Cryptography.X509Certificates.X509ContentType.Cert), cert.Export(Security.Cryptography.X509Certificates.X509ContentType.Pkcs12, password)))
        Return filePath
    End Function

    ''' <summary>Runs a dialog handler after the watcher's tick, so that the dialogs it opens are answered too.</summary>
    Private Shared Function Later(ByVal handler As Action(Of Form)) As Action(Of Form)
        ' BeginInvoke queues the handler on the dialog's message loop and returns at once; the
        ' handler receives the dialog f as its argument.
        Return Sub(f) f.BeginInvoke(handler, f)
    End Function

    Private Shared Sub LogIn(ByVal dialog As Form, ByVal password As String)
        ' The password is filled in before the click so that the login reads it; demo mode passes
        ' an empty one.
        CType(dialog, frmDssEtaxLogin).txtPassword.Text = password
        CType(dialog, frmDssEtaxLogin).btnLogin.PerformClick()
    End Sub

    ''' <summary>Presses メッセージ一覧 for the user ID and logs in; the handler gets the later dialogs.</summary>
    Private Function OpenMessages(ByVal id As String, ByVal password As String, ByVal handler As Action(Of Form)) As DialogWatcher
        Dim main As frmDssMain = StartMainWindow()
        main.txtUserIDNumber.Text = id
        ' Login dialogs are answered with the password, and every other dialog, such as the
        ' message selector or the message box, goes to handler.
        Using w As New DialogWatcher(DialogResult.OK, Later(Sub(f) If TypeOf f Is frmDssEtaxLogin Then LogIn(f, password) Else handler(f)))
            main.btnMessage.PerformClick()
            ' Returning inside Using disposes the watcher before the caller gets it, yet the
            ' logout and certificate tests still read its Messages afterwards.
            Return w
        End Using
    End Function

    Private Shared Function Rows(ByVal box As Form) As List(Of DataGridViewRow)
        Return CType(box, frmDssMessageBox).dgvMessageList.Rows.Cast(Of DataGridViewRow).ToList()
    End Function

    ''' <summary>Selects the row of a mail file as a click does.</summary>
    Private Shared Sub SelectMail(ByVal box As Form, ByVal name As String)
        ' Column 9 holds the mail file path, matched on its end; Single throws unless exactly one
        ' row matches. The current cell is put in column 1 rather than the flag column 0.
        CType(box, frmDssMessageBox).dgvMessageList.CurrentCell = Rows(box).Single(Function(r) CStr(r.Cells(9).Value).EndsWith(name)).Cells(1)
    End Sub

    Private Shared Function Restricted(ByVal box As Form) As Integer
        ' Column 0 is the flag column; a restricted row holds a value there, so every row whose
        ' value is not Nothing is counted.
        Return Rows(box).Where(Function(r) r.Cells(0).Value IsNot Nothing).Count()
    End Function

    <Fact>
    Public Sub SendFilesTheReceiptShowsItAndMarksTheFileSent()
        Dim main As frmDssMain = StartMainWindow(Xtx())
        ' The path is kept before sending, because a successful send removes this working copy.
        Dim working As String = main.certData.XTXFilePath
        Dim shown As String = Nothing
        Using New DialogWatcher(DialogResult.OK, Later(Sub(f)
                                                     ' The login dialog is answered first; the next
                                                     ' dialog is the receipt list, whose column 7 values
                                                     ' are joined to compare with the receipt's file
                                                     ' name.
                                                     If TypeOf f Is frmDssEtaxLogin Then LogIn(f, "zeimu2300") : Return
                                                     shown = String.Join(",", Rows(f).Select(Function(r) r.Cells(7).Value))
                                                     f.Close()
                                                 End Sub))
            main.btnSend.PerformClick()
        End Using

        ' Exactly one receipt TXT is expected, and the single row shown must equal its name
        ' without the extension.
        Dim receipt As String = Directory.GetFiles(paths.GetResBoxFolderPath(Taxpayer).Replace("\", "/"), "*.TXT").Single()
        Assert.Equal(Path.GetFileNameWithoutExtension(receipt), shown)
        Assert.Contains("項目見出し_3=受付日時", ReadSjis(receipt))
        ' The working copy is replaced by a file whose name has 済 after the procedure ID, which
        ' marks it as sent.
        Assert.False(File.Exists(working))
        Assert.Single(Directory.GetFiles(Path.GetDirectoryName(working), "RSH0010済*.XTX"))
    End Sub

    <Fact>
    Public Sub SendWithAWrongPasswordShowsId007AndSendsNothing()
        Dim main As frmDssMain = StartMainWindow(Xtx())
        ' Only the login form reaches the handler and gets the wrong password; the failure text is
        ' collected in Messages.
        Using w As New DialogWatcher(DialogResult.OK, Later(Sub(f) LogIn(f, "zeimu0000")))
            main.btnSend.PerformClick()
            Assert.StartsWith("国税庁受付システムへのログインに失敗しました。" & vbCrLf & "(認証エラー", w.Messages.Single())
        End Using
        ' After the failed login no session is left open and the XTX is still in place, unsent.
        Assert.False(main.loginData.EtaxCmmInstance.IsLogin)
        Assert.True(File.Exists(main.certData.XTXFilePath))
    End Sub

    <Fact>
    Public Sub SendingAnUnsignedFileIsRejected()
        Dim xtxPath As String = Xtx("")
        ' SetData is called directly; the XTX without a signature element is refused, no receipt
        ' is written and the file stays where it was.
        Assert.False(LoggedIn(Taxpayer, "zeimu2300").SetData(xtxPath, work, Taxpayer))
        Assert.Empty(Directory.GetFiles(work, "*.TXT"))
        Assert.True(File.Exists(xtxPath))
    End Sub

    <Fact>
    Public Sub MessageListFetchesTheMailsMarksTheSelectedOneReadAndFetchesAgain()
        Dim counts As New List(Of Integer)
        OpenMessages(Taxpayer, "zeimu2300", Sub(f)
                                                ' These counts are taken before 再受信: all listed
                                                ' rows, then the restricted ones among them.
                                                counts.AddRange({Rows(f).Count, Restricted(f)})
                                                ' Selecting 00000003 marks it as read, which the
                                                ' check of its file after the dialog confirms.
                                                SelectMail(f, "00000003.txt")
                                                CType(f, frmDssMessageBox).btnSaiJusin.PerformClick()
                                                counts.Add(Rows(f).Count)
                                                f.Close()
                                            End Sub)
        ' The unread mails, one of them restricted; 再受信 takes the mail read before as well.
        Assert.Equal({4, 1, 5}, counts)
        Assert.Contains("内容_未読フラグ=既", ReadSjis(Path.Combine(Box(Taxpayer), "00000003.txt")))
        Assert.Contains("内容_未読フラグ=未", ReadSjis(Path.Combine(Box(Taxpayer), "00000004.txt")))
    End Sub

    <Fact>
    Public Sub DownloadButtonsSaveAndOpenTheNoticeAndTheCertificateData()
        ' Install has to run before the buttons are pressed so that WasOpened can report the files
        ' they open.
        DefaultProgram.Install()
        Dim saveAs As String = Path.Combine(work, "証明書.xml")
        Dim enabled As New List(Of Boolean)
        OpenMessages(Taxpayer, "zeimu2300", Sub(f)
                                                ' Any dialog other than the message box is a file
                                                ' dialog, and it is answered by choosing saveAs.
                                                If TypeOf f IsNot frmDssMessageBox Then ChooseFile(f, saveAs) : Return
                                                Dim box As frmDssMessageBox = CType(f, frmDssMessageBox)
                                                SelectMail(f, "00000003.txt")
                                                ' The enabled states are recorded for each mail:
                                                ' 00000003 enables only the notice button and
                                                ' 00000004 only the certificate-data button, which
                                                ' gives {True, False, False, True}.
                                                enabled.AddRange({box.btnTsuchisho.Enabled, box.btnShinSeisyo.Enabled})
                                                box.btnTsuchisho.PerformClick()
                                                SelectMail(f, "00000004.txt")
                                                enabled.AddRange({box.btnTsuchisho.Enabled, box.btnShinSeisyo.Enabled})
                                                box.btnShinSeisyo.PerformClick()
                                                f.Close()
                                            End Sub)
        Assert.Equal({True, False, False, True}, enabled)
        Assert.Contains("<TSUCHISHO>", File.ReadAllText(Path.Combine(Box(Taxpayer), "T_00000003.XML")))
        Assert.Contains("<SHOMEISHO>", File.ReadAllText(saveAs))
        ' Both downloads are handed to the default program under names made of T_ or K_ and the
        ' mail number.
        Assert.True(DefaultProgram.WasOpened("T_00000003.XML"))
        Assert.True(DefaultProgram.WasOpened("K_00000004.XML"))
    End Sub

    <Fact>
    Public Sub LogoutButtonEndsTheSessionAndDisablesTheButtons()
        Dim states As Boolean() = Nothing
        Dim statusTexts As New List(Of String)
        Dim w As DialogWatcher = OpenMessages(Taxpayer, "zeimu2300", Sub(f)
                                                                         Dim box As frmDssMessageBox = CType(f, frmDssMessageBox)
                                                                         ' The first status label shows the logged-in user
                                                                         ' before logout and is empty after it.
                                                                         statusTexts.Add(box.stbLoginInfo.Items.OfType(Of ToolStripStatusLabel)().FirstOrDefault()?.Text)
                                                                         ' The watcher answers the logout confirmation with
                                                                         ' OK, so the click goes on to end the session.
                                                                         box.btnLogout.PerformClick()
                                                                         states = {box.btnLogout.Enabled, box.btnSaiJusin.Enabled, box.btnTsuchisho.Enabled, box.btnShinSeisyo.Enabled}
                                                                         statusTexts.Add(box.stbLoginInfo.Items.OfType(Of ToolStripStatusLabel)().FirstOrDefault()?.Text)
                                                                         f.Close()
                                                                     End Sub)
        Assert.Contains("国税庁受付システムからログアウトします。よろしいですか？", w.Messages)
        Assert.Equal({False, False, False, False}, states)
        Assert.Equal({"ログイン中：" & Taxpayer, ""}, statusTexts)
        ' The session belongs to the main form's login data and not to the message box, so logging
        ' out there ends it for the whole application and releases CLCComm.
        Assert.False(AppMain.MainForm.loginData.EtaxCmmInstance.IsLogin)
        Assert.Null(AppMain.MainForm.loginData.EtaxCmmInstance.CLCComm)
    End Sub

    <Fact>
    Public Sub ChangingTheUserIdWhileLoggedInAsksId009AndLogsOut()
        ' Logs in as the taxpayer and closes the list, which leaves that session open.
        OpenMessages(Taxpayer, "zeimu2300", Sub(f) f.Close())
        Dim main As frmDssMain = AppMain.MainForm
        main.txtUserIDNumber.Text = Accountant
        Dim loginFor As String = Nothing
        Using w As New DialogWatcher(DialogResult.OK, Later(Sub(f)
                                                          loginFor = CType(f, frmDssEtaxLogin).lblUserIDNumber2.Text
                                                          CType(f, frmDssEtaxLogin).btnCancel.PerformClick()
                                                      End Sub))
            ' With a different ID, the click first asks to log out of the old one; the message
            ' names both IDs on separate lines, OK continues to a login for the new ID, and that
            ' login is cancelled.
            main.btnMessage.PerformClick()
            Assert.Matches("' " & Taxpayer & " '.*\n.*' " & Accountant & " '", w.Messages.Single())
        End Using
        Assert.Equal(Accountant, loginFor)
        ' Even though the new login was cancelled, the old session has still ended.
        Assert.False(main.loginData.EtaxCmmInstance.IsLogin)
    End Sub

    <Fact>
    Public Sub TaxAccountantAuthenticatesByCertificateFileAndSeesTheRestrictedMails()
        ' The certificate is written with password test1234. The first OK uses a wrong password,
        ' which produces the one 認証エラー message, and the second OK succeeds.
        Dim p12 As String = CertificateFile("auth.p12", "test1234")
        Dim counts As New List(Of Integer)
        Dim w As DialogWatcher = OpenMessages(Accountant, "zeiri1200", Sub(f)
                                                                           ' For the tax accountant a frmDssMenuEtaxMsgSelect
                                                                           ' dialog comes first; btnMidoku is pressed, and the
                                                                           ' certificate dialog follows.
                                                                           If TypeOf f Is frmDssMenuEtaxMsgSelect Then CType(f, frmDssMenuEtaxMsgSelect).btnMidoku.PerformClick() : Return
                                                                           If TypeOf f Is frmDssEtaxCertShitei Then
                                                                               Dim choice As frmDssEtaxCertShitei = CType(f, frmDssEtaxCertShitei)
                                                                               choice.optFileReference.Checked = True
                                                                               choice.txtFileName.Text = p12
                                                                               choice.txtPassword.Text = "wrong"
                                                                               choice.btnOK.PerformClick()
                                                                               choice.txtPassword.Text = "test1234"
                                                                               choice.btnOK.PerformClick()
                                                                               Return
                                                                           End If
                                                                           counts.AddRange({Rows(f).Count, Restricted(f)})
                                                                           f.Close()
                                                                       End Sub)
        Assert.StartsWith("認証エラー", w.Messages.Single())
        ' {3, 0}: after authentication three mails are listed and none of them is restricted.
        Assert.Equal({3, 0}, counts)
    End Sub

    <Fact>
    Public Sub TaxAccountantWithoutAuthenticationListsTheMailsRestricted()
        Dim counts As New List(Of Integer)
        OpenMessages(Accountant, "zeiri1200", Sub(f)
                                                  ' btnKidoku leads straight to the list with no
                                                  ' certificate dialog, since the handler casts every
                                                  ' other dialog to the message box; all three rows
                                                  ' come restricted, which gives {3, 3}.
                                                  If TypeOf f Is frmDssMenuEtaxMsgSelect Then CType(f, frmDssMenuEtaxMsgSelect).btnKidoku.PerformClick() : Return
                                                  counts.AddRange({Rows(f).Count, Restricted(f)})
                                                  f.Close()
                                              End Sub)
        Assert.Equal({3, 3}, counts)
    End Sub

    <Fact>
    Public Sub MessageBoxAuthenticationReadsTheCardInTheIcCardReader()
        Dim etax As DssEtaxCommunication = LoggedIn(Accountant, "zeiri1200")
        ' With no card file present the check fails with the reason that no IC card is inserted.
        Assert.False(etax.ChkMessageBoxAuthority(True, "JPKI Crypto Service Provider for Auth", "", ""))
        Assert.Equal("認証エラー" & vbCrLf & "ICカードが挿入されていません。", etax.ErrMessage)
        ' Writing the PKCS#12 file to the card path with an empty password makes the same call
        ' succeed.
        CertificateFile(card, "")
        Assert.True(etax.ChkMessageBoxAuthority(True, "JPKI Crypto Service Provider for Auth", "", ""), etax.ErrMessage)
        Assert.True(etax.GetMsgList(Box(Accountant), False))
        ' After authentication every stored mail contains its detail section.
        Assert.All(Directory.GetFiles(Box(Accountant), "*.txt"), Sub(f) Assert.Contains("[メール詳細]", ReadSjis(f)))
    End Sub

    <Fact>
    Public Sub DemoModeLogsInSendsAndListsWithoutTheReceptionSystem()
        ' etaxdemo=Y is written to the local ini before the window starts, so the window runs in
        ' demo mode.
        WriteSjis(LocalIniPath(), "[SYSTEM]", "etaxdemo=Y")
        Dim main As frmDssMain = StartMainWindow(Xtx())
        Dim working As String = main.certData.XTXFilePath
        Dim windows As New List(Of String)
        Using New DialogWatcher(DialogResult.OK, Later(Sub(f)
                                                     ' In demo mode the login is answered with an empty
                                                     ' password and still succeeds.
                                                     If TypeOf f Is frmDssEtaxLogin Then LogIn(f, "") : Return
                                                     ' MsgMode tells which job opened the message box:
                                                     ' SOKUJI after sending and JUSHIN after the message
                                                     ' button.
                                                     windows.Add(CType(f, frmDssMessageBox).MsgMode.ToString())
                                                     f.Close()
                                                 End Sub))
            main.btnSend.PerformClick()
            main.btnMessage.PerformClick()
        End Using
        Assert.Equal({"SOKUJI", "JUSHIN"}, windows)
        Assert.Single(Directory.GetFiles(Path.GetDirectoryName(working), "RSH0010済*.XTX"))
        ' The per-user data folder never comes into being, because in demo mode the reception
        ' system is not contacted.
        Assert.False(Directory.Exists(data))
    End Sub

    <Fact>
    Public Sub MailListedWithoutItsOptionalFieldsIsStoredAsBrowsable()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        ' With True as the second argument, the listed mail is still stored with an empty 受信結果
        ' value and a detail section, and IsEtsuranKahiTaioModule stays False.
        Assert.True(etax.GetMsgList(Box(Taxpayer), True))
        Assert.False(etax.IsEtsuranKahiTaioModule)
        Dim mail As String = ReadSjis(Path.Combine(Box(Taxpayer), "00000001.txt"))
        Assert.Contains("内容_受信結果=" & vbCrLf, mail)
        Assert.Contains("[メール詳細]", mail)
    End Sub

    <Fact>
    Public Sub MsgBoxAfterProcLeavesTheList()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        Assert.True(etax.GetMsgList(Box(Taxpayer), False))
        ' After GetMsgList the session is on screen SU00S090, and MsgBoxAfterProc takes it back to
        ' SU00S020.
        Assert.Equal("SU00S090", etax.ScreenID)
        Assert.True(etax.MsgBoxAfterProc())
        Assert.Equal("SU00S020", etax.ScreenID)
    End Sub

    <Fact>
    Public Sub SetAnshoBangoChangesThePasswordAndRejectsWrongInput()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        ' A wrong current password fails with the input error; each failed change is followed by
        ' SetAnshoBangoAfterProc, which returns True.
        Assert.False(etax.SetAnshoBango("zeimu0000", "kokuzei2024", "kokuzei2024"))
        Assert.Equal("暗証番号の入力内容が不正です。", etax.ErrMessage)
        Assert.True(etax.SetAnshoBangoAfterProc())
        ' The right current password with a new value that differs from its confirmation also
        ' fails.
        Assert.False(etax.SetAnshoBango("zeimu2300", "kokuzei2024", "kokuzei2025"))
        Assert.True(etax.SetAnshoBangoAfterProc())
        Assert.True(etax.SetAnshoBango("zeimu2300", "kokuzei2024", "kokuzei2024"), etax.ErrMessage)
        ' A new instance shows the change was kept: the old password is refused and the new one is
        ' accepted.
        Dim again As New DssEtaxCommunication
        Assert.True(again.SetMainMenu(Taxpayer))
        Assert.False(again.Login(Taxpayer, "zeimu2300"))
        Assert.True(again.Login(Taxpayer, "kokuzei2024"))
        ' Logout releases the communication object: a login without SetMainMenu fails without throwing.
        again.Logout()
        Assert.False(again.Login(Taxpayer, "kokuzei2024"))
    End Sub

    <Fact>
    Public Sub SetNozeiKakuninInfoRegistersTheNumberAndRejectsABadOne()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        ' A five-digit number is refused with the input-error text, while six digits are accepted
        ' and written to account.xml as paymentNo.
        Assert.False(etax.SetNozeiKakuninInfo("12345", "ｺｸｾﾞｲ ﾀﾛｳ"))
        Assert.Equal("納税用確認番号等の入力内容が不正です。", etax.ErrMessage)
        Assert.True(etax.SetNozeiKakuninInfoAfterProc())
        Assert.True(etax.SetNozeiKakuninInfo("123456", "ｺｸｾﾞｲ ﾀﾛｳ"), etax.ErrMessage)
        Assert.Contains("paymentNo=""123456""", File.ReadAllText(Path.Combine(data, Taxpayer, "account.xml")))
        ' A session the reception system has ended answers with its login screen: nothing is registered.
        etax.CLCComm.CreateRequest("XU00S020", Nothing)
        ' The request goes through CLCComm directly, without the handling of DssEtaxCommunication.
        etax.CLCComm.Send()
        Assert.False(etax.SetNozeiKakuninInfo("654321", "ｺｸｾﾞｲ ﾀﾛｳ"))
        Assert.StartsWith("ログアウトしました。", etax.ErrMessage)
    End Sub

    <Fact>
    Public Sub SetMailRegistersTheAddressAndRejectsAnUnmatchedOne()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        ' An address that does not match its confirmation is refused; after SetMailAfterProc the
        ' matching pair is registered in account.xml.
        Assert.False(etax.SetMail("taro@example.jp", "taro@example.com"))
        Assert.Equal("メールアドレス内容が不正です。", etax.ErrMessage)
        Assert.True(etax.SetMailAfterProc())
        Assert.True(etax.SetMail("taro@example.jp", "taro@example.jp"), etax.ErrMessage)
        Assert.Contains("mail=""taro@example.jp""", File.ReadAllText(Path.Combine(data, Taxpayer, "account.xml")))
    End Sub

    <Fact>
    Public Sub CertificateRegistrationScreenOfANewUserCanBeLeft()
        Dim etax As DssEtaxCommunication = LoggedIn(NewUser, "shinki2300")
        ' A new user's login leaves ErrMessage as 電子証明書; both SetShomeishoAfterProc and
        ' SetShomeisyoAfterProc lead to SU00S020.
        Assert.Equal("電子証明書", etax.ErrMessage)
        Assert.True(etax.SetShomeishoAfterProc())
        Assert.Equal("SU00S020", etax.ScreenID)
        ' A second login is needed because the first AfterProc already left that screen.
        etax = LoggedIn(NewUser, "shinki2300")
        Assert.True(etax.SetShomeisyoAfterProc())
        Assert.Equal("SU00S020", etax.ScreenID)
    End Sub

    <Fact>
    Public Sub SetShomeishoRegistersTheCertificateAndFilesTheReceipt()
        Dim etax As DssEtaxCommunication = LoggedIn(NewUser, "shinki2300")
        ' An XTX is not a certificate and is refused; the certificate-only file is accepted, and a
        ' receipt TXT is written to work.
        Assert.False(etax.SetShomeisho(Xtx(), work))
        Assert.True(etax.SetShomeisho(CertificateFile("user.cer", "", True), work), etax.ErrMessage)
        Assert.Contains("項目見出し_2=受付番号", ReadSjis(Directory.GetFiles(work, "*.TXT").Single()))
        ' Once the certificate is registered, a fresh login reports constOK instead of the
        ' registration screen.
        Assert.Equal(DssEtaxCommunication.constOK, LoggedIn(NewUser, "shinki2300").ErrCode)
    End Sub

    <Fact>
    Public Sub DownloadXmlCopiesTheReceivedDataOfAMailThatHasSome()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        ' Mail 00000001 carries received data and 00000003 has none; for 00000003 the call returns
        ' False and creates no file.
        Assert.True(etax.DownloadXML("00000001", Path.Combine(work, "r.xml")))
        Assert.Contains("<NOZEISHA_ID>" & Taxpayer, File.ReadAllText(Path.Combine(work, "r.xml")))
        Assert.False(etax.DownloadXML("00000003", Path.Combine(work, "none.xml")))
        Assert.False(File.Exists(Path.Combine(work, "none.xml")))
    End Sub

    <Fact>
    Public Sub RecieveSendingListSavesTheSendingListOfAMailThatHasOne()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        ' Only mail 00000001 has a sending list, so 00000002 returns False.
        Assert.True(etax.RecieveSendingList("00000001", Path.Combine(work, "s.xml")))
        Assert.Contains("<SOFUSHO>", File.ReadAllText(Path.Combine(work, "s.xml")))
        Assert.False(etax.RecieveSendingList("00000002", Path.Combine(work, "none.xml")))
    End Sub

    <Fact>
    Public Sub ReceivePrePrintSavesThePrePrintDataOfANotice()
        Dim etax As DssEtaxCommunication = LoggedIn(Taxpayer, "zeimu2300")
        ' Only notice 00000002 has pre-print data, so 00000001 returns False.
        Assert.True(etax.ReceivePrePrint("00000002", Path.Combine(work, "p.xml")))
        Assert.Contains("<JIZEN_INSATSU>", File.ReadAllText(Path.Combine(work, "p.xml")))
        Assert.False(etax.ReceivePrePrint("00000001", Path.Combine(work, "none.xml")))
    End Sub

End Class

Imports System.Xml
Imports System.Security.Cryptography.Xml

''' <summary>
''' Signing (job 3): 電子署名 on the main window, the signer and certificate choices, the
''' confirmation, and the signature in the working copy.
''' </summary>
Public Class SignerTests
    Implements IDisposable

    ''' <summary>
    ''' Password protects cert.p12. UseFile types the same constant into the dialog, so the
    ''' good-password tests must use it.
    ''' </summary>
    Private Const Password As String = "pw-1234"
    ''' <summary>
    ''' The card tests expect this text inside the failure message when no card file is present.
    ''' </summary>
    Private Const NoCard As String = "ICカードが挿入されていません"
    ''' <summary>
    ''' This is Shared, so openssl runs once for the whole class and every test reads the same key
    ''' and certificate files.
    ''' </summary>
    Private Shared ReadOnly certs As String = MakeCertificates()
    Private ReadOnly work As String = NewWorkFolder()
    ''' <summary>
    ''' A card counts as inserted only while this file exists. The file name is the signing
    ''' provider's name with ".p12".
    ''' </summary>
    Private ReadOnly card As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ICCard", "JPKI Crypto Service Provider for Sign.p12")
    ''' <summary>
    ''' Each time the confirmation dialog is shown, it adds one entry here: issued-to, issuer and
    ''' validity labels joined by "|".
    ''' </summary>
    Private ReadOnly confirmed As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removing the card keeps a card copied in by one test from reaching
        ' MissingCardShowsId014AfterThreeTries, which needs no card.
        If File.Exists(card) Then File.Delete(card)
        CloseMainWindow()
    End Sub

    ''' <summary>A key and self-signed certificate, as a PKCS#12 file with a password and one without.</summary>
    Private Shared Function MakeCertificates() As String
        Dim dir As String = NewWorkFolder()
        ' Both PKCS#12 exports share these options, which fix SHA1/3DES for key and certificate
        ' encryption and a SHA1 MAC.
        Dim pkcs12 As String = "pkcs12 -export -inkey key.pem -in cert.pem -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1 "
        ' The steps run in this order. The first makes key.pem and cert.pem, valid for 30 days,
        ' which the validity label check relies on. The second makes cert.p12 with Password. The
        ' third makes card.p12 with an empty password.
        For Each args As String In {"req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -days 30 -subj /C=JP/O=TestCA/CN=TestTaxpayer",
                                    pkcs12 & "-out cert.p12 -passout pass:" & Password, pkcs12 & "-out card.p12 -passout pass:"}
            ' Stderr is read to the end before WaitForExit so that a full pipe cannot block
            ' openssl. Exit codes are not checked.
            Using p As Process = Process.Start(New ProcessStartInfo("openssl", args) With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardError = True})
                p.StandardError.ReadToEnd()
                p.WaitForExit()
            End Using
        Next
        ' The folder holds key.pem, cert.pem, cert.p12 and card.p12. cert.pem is the certificate
        ' without its key.
        Return dir
    End Function

    ''' <summary>An XTX laid out on lines, as the program's sample is.</summary>
    Private Function WriteXtx(Optional ByVal dairiId As String = "") As String
        Dim filePath As String = Path.Combine(work, "RSH0010.xtx")
        ' NOZEISHA_ID is the ID that the taxpayer-signed tests expect from VerifiedSigners. The
        ' DAIRI_ID line is written only when an ID is given.
        File.WriteAllText(filePath, "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<DATA id=""DATA"">" & vbLf &
                          "<RSH0010 id=""RSH0010"" VR=""1.0"">" & vbLf & "<CONTENTS id=""CONTENTS"">" & vbLf & "<IT id=""IT"">" & vbLf &
                          "<NOZEISHA_ID>2300000000000001</NOZEISHA_ID>" & vbLf & "<NOZEISHA_NM>国税　太郎</NOZEISHA_NM>" & vbLf &
                          If(dairiId = "", "", "<DAIRI_ID>" & dairiId & "</DAIRI_ID>" & vbLf) &
                          "</IT>" & vbLf & "<KOA020 id=""KOA020""/>" & vbLf & "</CONTENTS>" & vbLf & "</RSH0010>" & vbLf & "</DATA>" & vbLf)
        Return filePath
    End Function

    ''' <summary>
    ''' Answers the signing dialogs: by default the certificate file with its password, and OK on
    ''' the confirmation (its labels are kept in confirmed).
    ''' </summary>
    Private Function Answering(Optional ByVal shitei As Action(Of frmDssEtaxCertShitei) = Nothing,
                               Optional ByVal signer As Action(Of frmDssSignatureSelect) = Nothing,
                               Optional ByVal kakunin As Action(Of frmDssEtaxCertKakunin) = Nothing) As Action(Of Form)
        ' By default the handler uses the certificate file with the right password, then presses
        ' OK.
        If shitei Is Nothing Then shitei = Sub(s) UseFile(s, Password).btnOK.PerformClick()
        If kakunin Is Nothing Then kakunin = Sub(k) k.btnOK.PerformClick()
        ' The answer is posted rather than run in the watcher's timer tick. A click that opens a
        ' further modal dialog then runs its nested loop outside the tick.
        Return Sub(f) f.BeginInvoke(New MethodInvoker(
            Sub()
                If TypeOf f Is frmDssEtaxCertShitei Then
                    shitei(CType(f, frmDssEtaxCertShitei))
                ElseIf TypeOf f Is frmDssSignatureSelect AndAlso signer IsNot Nothing Then
                    signer(CType(f, frmDssSignatureSelect))
                ElseIf TypeOf f Is frmDssEtaxCertKakunin Then
                    Dim k As frmDssEtaxCertKakunin = CType(f, frmDssEtaxCertKakunin)
                    ' The labels are recorded before answering, so a confirmation that is left by
                    ' Return still counts.
                    confirmed.Add(k.lblHakkoSaki2.Text & "|" & k.lblHakkoMoto2.Text & "|" & k.lblYukoKigen2.Text)
                    kakunin(k)
                Else
                    f.Close()
                End If
            End Sub))
    End Function

    Private Shared Function UseFile(ByVal s As frmDssEtaxCertShitei, ByVal pass As String) As frmDssEtaxCertShitei
        s.optFileReference.Checked = True
        s.txtFileName.Text = Path.Combine(certs, "cert.p12")
        s.txtPassword.Text = pass
        ' Returning the dialog lets callers chain .btnOK.PerformClick().
        Return s
    End Function

    ''' <summary>Checks every signature of the file and gives the signing users (KeyName).</summary>
    Private Shared Function VerifiedSigners(ByVal xtx As String) As String()
        ' Whitespace is kept because the XTX is laid out on lines. Dropping the text nodes between
        ' elements would change the signed content, and CheckSignature would fail.
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.Load(xtx)
        Dim users As New List(Of String)
        ' This selects only signatures that are direct children of the root, matched by local
        ' name. The next line then requires the dsig prefix.
        For Each sig As XmlElement In doc.DocumentElement.SelectNodes("*[local-name()='Signature']")
            Assert.Equal("dsig:Signature", sig.Name)
            Dim sx As New SignedXml(doc)
            sx.LoadXml(sig)
            ' CheckSignature() with no argument verifies using the key found in the signature's
            ' own KeyInfo.
            Assert.True(sx.CheckSignature())
            ' KeyName holds the user ID given to SignToReport. The second test uses two IDs to
            ' show this.
            users.Add(sig("dsig:KeyInfo")("dsig:KeyName").InnerText)
        Next
        Return users.ToArray()
    End Function

    <Fact>
    Public Sub SignsTheWorkingCopyWithACertificateFile()
        Dim xtx As String = WriteXtx()
        ' Passing the file as the start argument opens it the way a dropped file would be opened.
        Dim main As frmDssMain = StartMainWindow(xtx)
        Using w As New DialogWatcher(DialogResult.OK, Answering())
            main.btnSignature.PerformClick()
            Assert.Equal({"申請ファイルに電子署名を添付しました。"}, w.Messages)
        End Using

        ' Single() also asserts that the confirmation appeared exactly once.
        Dim labels As String() = confirmed.Single().Split("|"c)
        Assert.Contains("CN=TestTaxpayer", labels(0))
        Assert.Contains("O=TestCA", labels(1))
        ' The validity label holds the start and end dates, each followed by a space. The end is
        ' 30 days after today because of -days 30.
        Assert.Contains(Date.Today.ToShortDateString() & " ", labels(2))
        Assert.Contains(Date.Today.AddDays(30).ToShortDateString() & " ", labels(2))
        Assert.Equal("1", main.lblSignature2.Text)
        ' The signature goes into the working copy, certData.XTXFilePath, while xtx stays
        ' unsigned. That is why reopening xtx resets the count below.
        Assert.Equal({"2300000000000001"}, VerifiedSigners(main.certData.XTXFilePath))

        ' The unsigned original opened again by 参照 replaces the working copy, and the window says so.
        Using New DialogWatcher(DialogResult.OK, Sub(f) ChooseFile(f, xtx))
            main.btnReference.PerformClick()
        End Using
        Assert.Equal("0", main.lblSignature2.Text)
        Assert.False(main.btnSend.Enabled)
    End Sub

    <Fact>
    Public Sub ASecondSignatureLeavesTheFirstValidAndTheFileStillOpens()
        Dim xtx As String = WriteXtx()
        Dim signer As New DssEtaxSigner
        signer.GetCertFileInfo(Path.Combine(certs, "cert.p12"), Password)
        signer.SignToReport(xtx, "2300000000000001")
        ' The second signature is appended after the first. VerifiedSigners returns them in that
        ' order, and both must still verify.
        signer.SignToReport(xtx, "1200000000000002")

        Using w As New DialogWatcher(DialogResult.OK)
            ' A file with two signatures must open with no message and show a count of 2.
            Assert.Equal("2", StartMainWindow(xtx).lblSignature2.Text)
            Assert.Empty(w.Messages)
        End Using
        Assert.Equal({"2300000000000001", "1200000000000002"}, VerifiedSigners(xtx))
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsId014AndKeepsTheDialogOpen()
        Dim main As frmDssMain = StartMainWindow(WriteXtx())
        Dim stayedOpen As Boolean
        Using w As New DialogWatcher(DialogResult.OK, Answering(
            Sub(s)
                UseFile(s, "wrong").btnOK.PerformClick()
                ' PerformClick returns once the error message has been answered. A wrong password
                ' leaves the dialog visible with no result, and Cancel then ends signing.
                stayedOpen = s.Visible AndAlso s.DialogResult = DialogResult.None
                s.btnCancel.PerformClick()
            End Sub))
            main.btnSignature.PerformClick()
            Assert.StartsWith("電子証明書情報の取得に失敗しました。", w.Messages.Single())
        End Using
        Assert.True(stayedOpen)
        Assert.Equal("0", main.lblSignature2.Text)
        ' After the cancelled signing the working copy has no signature element.
        Assert.Empty(VerifiedSigners(main.certData.XTXFilePath))
    End Sub

    <Fact>
    Public Sub ReturnGoesBackToTheCertificateChoice()
        Dim main As frmDssMain = StartMainWindow(WriteXtx())
        Dim backInChoice As Boolean
        Using New DialogWatcher(DialogResult.OK, Answering(
            Sub(s)
                ' This click does not return until the first confirmation is closed. The kakunin
                ' action sees confirmed.Count = 1 and presses Return, which brings the choice
                ' dialog back.
                UseFile(s, Password).btnOK.PerformClick()
                backInChoice = s.Visible AndAlso s.DialogResult = DialogResult.None
                ' Pressing OK again opens a second confirmation. That one is answered OK, so
                ' signing ends with two confirmations but only one signature.
                s.btnOK.PerformClick()
            End Sub,
            kakunin:=Sub(k) If confirmed.Count = 1 Then k.btnReturn.PerformClick() Else k.btnOK.PerformClick()))
            main.btnSignature.PerformClick()
        End Using
        Assert.True(backInChoice)
        Assert.Equal(2, confirmed.Count)
        Assert.Equal("1", main.lblSignature2.Text)
    End Sub

    <Fact>
    Public Sub ShortUserIdAsksForTheSignerAndSignsAsTheChosenOne()
        ' The file carries a tax accountant ID, and a user ID of only four digits makes the signer
        ' choice appear.
        Dim main As frmDssMain = StartMainWindow(WriteXtx("1200000000000002"))
        main.txtUserIDNumber.Text = "1200"
        Using New DialogWatcher(DialogResult.OK, Answering(signer:=Sub(sel)
                                                                      sel.optNozeisha.Checked = True
                                                                      sel.btnNext.PerformClick()
                                                                  End Sub))
            main.btnSignature.PerformClick()
        End Using
        ' Choosing the taxpayer signs with NOZEISHA_ID, not the entered ID or DAIRI_ID.
        Assert.Equal({"2300000000000001"}, VerifiedSigners(main.certData.XTXFilePath))
    End Sub

    <Fact>
    Public Sub WithoutTaxAccountantTheSignerChoiceDefaultsToTheTaxpayer()
        Dim main As frmDssMain = StartMainWindow(WriteXtx())
        ' Without DAIRI_ID the accountant option is disabled. Next with no change then signs as
        ' the taxpayer.
        main.txtUserIDNumber.Text = "2300"
        Dim accountantEnabled As Boolean = True
        Using New DialogWatcher(DialogResult.OK, Answering(signer:=Sub(sel)
                                                                      accountantEnabled = sel.optZeirishi.Enabled
                                                                      sel.btnNext.PerformClick()
                                                                  End Sub))
            main.btnSignature.PerformClick()
        End Using
        Assert.False(accountantEnabled)
        Assert.Equal({"2300000000000001"}, VerifiedSigners(main.certData.XTXFilePath))
    End Sub

    <Fact>
    Public Sub IcCardListsTheSigningProviderOnlyAndSignsWithTheCard()
        Directory.CreateDirectory(Path.GetDirectoryName(card))
        ' This copy is the inserted card, using the password-less card.p12. Dispose removes it.
        File.Copy(Path.Combine(certs, "card.p12"), card, True)
        Dim main As frmDssMain = StartMainWindow(WriteXtx())
        Dim providers As String() = Nothing
        Using w As New DialogWatcher(DialogResult.OK, Answering(
            Sub(s)
                providers = s.cboNinshoServiceName.Items.Cast(Of String)().ToArray()
                s.btnOK.PerformClick()
            End Sub))
            main.btnSignature.PerformClick()
            ' Exactly one message must appear; its text is not checked here.
            Assert.Single(w.Messages)
        End Using
        ' With the card present, the provider list offers a single entry, the signing one.
        Assert.Equal(1, providers.Length)
        Assert.Contains("署名用", providers(0))
        Assert.Equal("1", main.lblSignature2.Text)
        Assert.Equal({"2300000000000001"}, VerifiedSigners(main.certData.XTXFilePath))
    End Sub

    <Fact>
    Public Sub MissingCardShowsId014AfterThreeTries()
        Dim main As frmDssMain = StartMainWindow(WriteXtx())
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Using w As New DialogWatcher(DialogResult.OK, Answering(
            Sub(s)
                ' OK with the dialog's default choice tries the card, which is absent. Cancel then
                ' ends signing after the error.
                s.btnOK.PerformClick()
                s.btnCancel.PerformClick()
            End Sub))
            main.btnSignature.PerformClick()
            Assert.StartsWith("電子証明書情報の取得に失敗しました。", w.Messages.Single())
            Assert.Contains(NoCard, w.Messages.Single())
        End Using
        ' The duration window requires the failure to arrive after repeated card reads, not at
        ' once, while still finishing within ten seconds.
        Assert.InRange(watch.ElapsedMilliseconds, 2000, 10000)
        Assert.Equal("0", main.lblSignature2.Text)
    End Sub

    <Fact>
    Public Sub CertificateWithoutPrivateKeyIsRefused()
        ' cert.pem holds only the certificate, so reading it must fail with a message naming the
        ' missing private key.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() New DssEtaxSigner().GetCertFileInfo(Path.Combine(certs, "cert.pem"), "x"))
        Assert.Contains("秘密鍵", ex.Message)
    End Sub

End Class

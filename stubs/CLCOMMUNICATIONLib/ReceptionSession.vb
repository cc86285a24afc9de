' Stand-in for the tax agency's reception system behind the e-Tax communication component, written
' from what DssEtaxCommunication expects of it. Not the maker's code. Its data folder holds
' reception.xml (the last receipt and mail numbers, the procedure names) and a folder per account:
' account.xml (password, name, status, registrations and the message box) with the documents its
' mails carry, and sent\ with a copy of each file received.
Namespace CLCOMMUNICATIONLib

    ''' <summary>One session: the screen the caller is led through and the account logged in.</summary>
    Friend Class ReceptionSession
        Private Const DsigNs As String = "http://www.w3.org/2000/09/xmldsig#"
        ''' <summary>Named values of the mail detail screen besides its items and links.</summary>
        Private Shared ReadOnly DetailFields As String() = {"納税証明書_メッセージ", "納税証明書_ボタン_はい", "納税証明書_ボタン_いいえ",
            "納税証明書_リンク_はい", "納税証明書_リンク_いいえ", "受信データ（ＸＭＬ）見出し", "受信データ（ＸＭＬ）メッセージ",
            "受信データ_リンク項目名称", "送付書メッセージ", "送付書_リンク項目名称"}
        ''' <summary>Documents a mail can hold: the request that opens one, the mail attribute naming its
        ''' file, the screen that carries it, and the request that records its taking.</summary>
        Private Shared ReadOnly Documents As String(,) = {
            {"XU00S100_9", "notice", "SU00S290", "XU00S290_2"},
            {"XU00S100_7", "kofu", "SU00S280", "XU00S280_2"},
            {"XU00S100_5", "sendlist", "SU00S140", "XU00S140"},
            {"XU00S100_4_1", "preprint", "SU00S240", "XU00S240"}}
        ''' <summary>Statuses of tax-accountant accounts, whose mails need message-box authentication.</summary>
        Private Shared ReadOnly TaxAccountant As String() = {"103", "104", "105", "107", "108"}

        Private ReadOnly m_Root As String
        Private m_UserId As String = ""
        Private m_LoggedIn As Boolean
        Private m_Authenticated As Boolean
        ''' <summary>The mail whose detail is open.</summary>
        Private m_MailNo As String
        ''' <summary>Where acknowledging the last 190 notice leads.</summary>
        Private m_Back As String = "SU00S010"

        Friend Sub New(ByVal root As String)
            m_Root = Path.GetFullPath(root)
        End Sub

        Friend Function Handle(ByVal req As CLCHttpRequest) As CLCHttpResponse
            Select Case req.Id
                Case "XU00S010", "XU00S010_1"
                    m_LoggedIn = False
                    m_Authenticated = False
                    m_UserId = req.Text("sUserId")
                    If req.Id = "XU00S010" Then Return Screen("SU00S010")
                    Dim acc As XElement = Account()
                    If acc Is Nothing OrElse acc.@password <> req.Text("sPwd") Then
                        Return Notice("認証エラー", "利用者識別番号又は暗証番号に誤りがあります。", "SU00S010")
                    End If
                    m_LoggedIn = True
                    ' An account without a registered certificate is led to its registration first.
                    Return Screen(If(acc.Element("certificate") Is Nothing, "SU00S040", "SU00S020"))
                Case "XU00S190"
                    Return Screen(If(m_LoggedIn, m_Back, "SU00S010"))
            End Select
            If Not m_LoggedIn Then Return Screen("SU00S010")

            For i As Integer = 0 To Documents.GetLength(0) - 1
                If req.Id = Documents(i, 0) OrElse req.Id = Documents(i, 3) Then Return TakeDocument(Documents(i, 1), Documents(i, 2), req.Id = Documents(i, 3))
            Next
            Select Case req.Id
                Case "XU00S020"
                    m_LoggedIn = False
                    m_Authenticated = False
                    Return Screen("SU00S010")
                Case "XU00S020_BUSINESS_1" : Return Screen("SU00S070")
                Case "XU00S020_BUSINESS_2", "XU00S100_6"
                    m_MailNo = Nothing
                    Return Screen("SU00S090")
                Case "XU00S020_BUSINESS_3" : Return Screen("SU00S030")
                Case "XU00S020_BUSINESS_4" : Return Screen("SU00S160")
                Case "XU00S020_BUSINESS_5" : Return Screen("SU00S040")
                Case "XU00S020_BUSINESS_6" : Return Screen("SU00S250")
                Case "XU00S020_BUSINESS_13" : Return Screen("SU00S760")
                Case "XU00S760", "XU00S760_1" : Return Screen("SU00S770")
                Case "XU00S030_2", "XU00S040_2", "XU00S040_3", "XU00S050", "XU00S080", "XU00S090_2", "XU00S160_2", "XU00S250_2", "XU00S760_2"
                    m_MailNo = Nothing
                    Return Screen("SU00S020")
                Case "XU00S070" : Return Receive(CLCCommunication.LocalPath(req.Text("sSendFileSel")))
                Case "XU00S040" : Return RegisterCertificate(CLCCommunication.LocalPath(req.Text("sEcertFileSel")))
                Case "XU00S090"
                    Dim acc As XElement = Account()
                    Dim mail As XElement = FindMail(acc, req.Text("objSel"))
                    If mail Is Nothing OrElse Not Browsable(acc, mail) Then
                        Return Notice("メール詳細", If(mail Is Nothing, "指定されたメールはありません。", "このメールは、メッセージボックスの閲覧認証の後に閲覧できます。"), "SU00S090")
                    End If
                    mail.SetAttributeValue("read", "1")
                    acc.Document.Save(AccountFile())
                    m_MailNo = mail.@no
                    Return Screen("SU00S100")
                Case "XU00S030"
                    Dim pwd As String = req.Text("sNewPwd")
                    Return Register("SU00S030", If(Account().@password <> req.Text("sOldPwd"), "現在の暗証番号に誤りがあります。",
                        If(pwd <> req.Text("sNewPwdKknn"), "新しい暗証番号と確認用の暗証番号が一致しません。",
                        If(Not Regex.IsMatch(pwd, "^(?=.*[0-9])(?=.*[A-Za-z])[0-9A-Za-z]{8,50}$"), "暗証番号は、英字と数字を含む半角英数字 8 文字以上 50 文字以内で入力してください。", Nothing))),
                        "暗証番号を変更しました。", "password", pwd)
                Case "XU00S250"
                    Dim no As String = req.Text("sNziPwd"), name As String = req.Text("sNziKnShmNm").Trim()
                    Return Register("SU00S250", If(Not Regex.IsMatch(no, "^[0-9]{6}$"), "納税用確認番号は半角数字 6 桁で入力してください。",
                        If(name = "", "納税用カナ氏名・名称を入力してください。", Nothing)),
                        "納税用確認番号等を登録しました。", "paymentNo", no, "paymentName", name)
                Case "XU00S160"
                    Dim address As String = req.Text("sNewMaddr")
                    Return Register("SU00S160", If(address <> req.Text("sNewMaddrKknn"), "メールアドレスと確認用のメールアドレスが一致しません。",
                        If(Not Regex.IsMatch(address, "^[^@\s]+@[^@\s]+\.[^@\s]+$"), "メールアドレスの形式に誤りがあります。", Nothing)),
                        "メールアドレスを登録しました。", "mail", address)
                Case "XU00S770"
                    ' The component has read the certificate (or failed to) and attached it.
                    Dim cert As X509Certificate2 = If(req.Parameters.ContainsKey("certificate"), CType(req.Parameters("certificate"), X509Certificate2), Nothing)
                    Dim failure As String = If(cert Is Nothing, req.Text("error"), If(Not cert.HasPrivateKey, "電子証明書に秘密鍵がありません。", If(Expired(cert), "電子証明書の有効期間外です。", Nothing)))
                    If failure IsNot Nothing Then Return Notice("認証エラー", failure, "SU00S760")
                    m_Authenticated = True
                    Return Screen("SU00S020")
            End Select
            Throw New InvalidOperationException("受付システムが扱わない要求です: " & req.Id)
        End Function

        ''' <summary>The file a download link of this session's account names.</summary>
        Friend Function Document(ByVal link As String) As String
            Dim full As String = Path.GetFullPath(Path.Combine(m_Root, link.Replace("/"c, Path.DirectorySeparatorChar)))
            If Not m_LoggedIn OrElse Not full.StartsWith(Path.Combine(m_Root, m_UserId) & Path.DirectorySeparatorChar) OrElse Not File.Exists(full) Then
                Throw New FileNotFoundException("リンク先のデータがありません: " & link)
            End If
            Return full
        End Function

        Private Function Screen(ByVal id As String) As CLCHttpResponse
            Dim r As New CLCHttpResponse(id)
            Select Case id
                Case "SU00S020"
                    r.Add("ステータス", Account().@status)
                Case "SU00S090"
                    Dim acc As XElement = Account()
                    Dim mails As List(Of XElement) = acc.Elements("mail").OrderByDescending(Function(m) m.@no).ToList()
                    r.Add("内容", mails.Count.ToString())
                    For Each m As XElement In mails
                        r.Add("内容_メール通番", m.@no)
                        r.Add("内容_未読フラグ", If(m.@read = "1", "1", "0"))
                        r.Add("内容_格納日時", m.@stored)
                        r.Add("内容_受付日時", m.@accepted)
                        r.Add("内容_受付番号", m.@receipt)
                        r.Add("内容_手続き名", m.@procedure)
                        r.Add("内容_納税者等名", m.@taxpayer)
                        ' A mail filed before the reception result and the browsing flag were kept
                        ' (no result attribute) carries neither.
                        r.Add("内容_受信結果", m.@result)
                        r.Add("内容_メール詳細閲覧可否フラグ", If(m.@result Is Nothing, Nothing, If(Browsable(acc, m), "1", "0")))
                    Next
                Case "SU00S100"
                    Dim acc As XElement = Account()
                    Dim m As XElement = FindMail(acc, m_MailNo)
                    r.Add("タイトル", m.@title)
                    r.Add("サブタイトル", m.@subtitle)
                    AddItems(r, m.Elements("item"), "メール詳細_詳細編集項目カウント", "メール詳細_詳細編集項目")
                    AddItems(r, m.Elements("mpn"), "ＭＰＮ用編集項目_項目_カウント", "ＭＰＮ用編集項目_項目")
                    For Each f As String In DetailFields
                        r.Add(f, If(m.Elements("field").FirstOrDefault(Function(e) e.@name = f)?.Value, ""))
                    Next
                    r.Add("ステータス", If(m.@status, acc.@status))
                    r.Add("受信データ_リンク情報", Link(m, "received"))
                    r.Add("送付書_リンク情報", Link(m, "sendlist"))
                    r.Add("通知書", If(Link(m, "notice") = "", "0", "1"))
                    r.Add("交付請求", If(Link(m, "kofu") = "", "0", "1"))
            End Select
            Return r
        End Function

        Private Shared Sub AddItems(ByVal r As CLCHttpResponse, ByVal items As IEnumerable(Of XElement), ByVal countName As String, ByVal prefix As String)
            r.Add(countName, items.Count().ToString())
            For Each item As XElement In items
                r.Add(prefix & "_見出し", item.@caption)
                r.Add(prefix & "_内容", item.Value)
                r.Add(prefix & "_内容_種別", If(item.@type, ""))
            Next
        End Sub

        Private Function Notice(ByVal title As String, ByVal subtitle As String, ByVal back As String) As CLCHttpResponse
            m_Back = back
            Dim r As New CLCHttpResponse("SU00S190")
            r.Add("タイトル", title)
            r.Add("サブタイトル", subtitle)
            Return r
        End Function

        ''' <summary>Opens a document of the open mail as the current data, or records its taking.</summary>
        Private Function TakeDocument(ByVal kind As String, ByVal screenId As String, ByVal record As Boolean) As CLCHttpResponse
            Dim acc As XElement = Account()
            Dim mail As XElement = FindMail(acc, m_MailNo)
            If mail Is Nothing OrElse Link(mail, kind) = "" Then
                Return Notice("メール詳細", "このメールには取得できるデータがありません。", If(mail Is Nothing, "SU00S090", "SU00S100"))
            End If
            If record Then
                mail.Add(New XElement("taken", New XAttribute("data", kind), New XAttribute("at", Date.Now.ToString("yyyy/MM/dd HH:mm:ss"))))
                acc.Document.Save(AccountFile())
                Return Screen("SU00S100")
            End If
            Dim r As New CLCHttpResponse(screenId)
            If kind = "kofu" Then r.Add("リンク_ダウンロード", Link(mail, kind)) Else r.Document = Document(Link(mail, kind))
            Return r
        End Function

        ''' <summary>XU00S070: takes a signed application file of this user.</summary>
        Private Function Receive(ByVal xtx As String) As CLCHttpResponse
            Dim doc As New XmlDocument With {.XmlResolver = Nothing}
            Try
                doc.Load(xtx)
            Catch ex As Exception
                Return Notice("認証エラー", "申告等データを読み込めません。", "SU00S020")
            End Try
            Dim proc As XmlElement = If(doc.DocumentElement.Name = "DATA", doc.DocumentElement.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(), Nothing)
            Dim ids As String() = {"NOZEISHA_ID", "DAIRI_ID", "NOZEISHA_NM"}.Select(Function(n) doc.GetElementsByTagName(n).Cast(Of XmlNode)().FirstOrDefault()?.InnerText.Trim()).ToArray()
            If proc Is Nothing Then Return Notice("認証エラー", "申告等データの形式が正しくありません。", "SU00S020")
            If doc.GetElementsByTagName("Signature", DsigNs).Count = 0 Then Return Notice("認証エラー", "申告等データに電子署名がありません。", "SU00S020")
            If ids(0) <> m_UserId AndAlso ids(1) <> m_UserId Then Return Notice("認証エラー", "申告等データの利用者識別番号がログインした利用者と異なります。", "SU00S020")

            Dim acc As XElement = Account()
            Dim system As XDocument = XDocument.Load(Path.Combine(m_Root, "reception.xml"))
            Dim receipt As String = NextReceipt(system)
            Dim mailNo As String = (CInt(system.Root.@lastMail) + 1).ToString("00000000")
            system.Root.SetAttributeValue("lastMail", mailNo)
            system.Save(Path.Combine(m_Root, "reception.xml"))
            Directory.CreateDirectory(Path.Combine(m_Root, m_UserId, "sent"))
            File.Copy(xtx, Path.Combine(m_Root, m_UserId, "sent", receipt & ".xtx"))

            Dim stamp As String = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
            Dim procName As String = If(system.Root.Elements("procedure").FirstOrDefault(Function(p) p.@id = proc.Name)?.@name, proc.Name)
            Dim name As String = If(String.IsNullOrEmpty(ids(2)), acc.@name, ids(2))
            Dim items As String(,) = {{"利用者識別番号", m_UserId}, {"氏名又は名称", name}, {"受付番号", receipt}, {"受付日時", stamp}, {"手続き名", procName}, {"送信データ", Path.GetFileName(xtx)}}
            Dim mail As New XElement("mail", New XAttribute("no", mailNo), New XAttribute("stored", stamp), New XAttribute("accepted", stamp),
                New XAttribute("receipt", receipt), New XAttribute("result", "受付完了"), New XAttribute("procedure", procName), New XAttribute("taxpayer", name),
                New XAttribute("title", "受信通知"), New XAttribute("subtitle", "送信されたデータを受け付けました。"))
            For i As Integer = 0 To items.GetLength(0) - 1
                mail.Add(New XElement("item", New XAttribute("caption", items(i, 0)), items(i, 1)))
            Next
            acc.Add(mail)
            acc.Document.Save(AccountFile())
            Return Result("SU00S080", "即時通知", {"送信されたデータを受け付けました。", "受信通知をメッセージボックスに格納しました。", ""}, acc, items)
        End Function

        ''' <summary>XU00S040: registers the certificate of a certificate file for this user.</summary>
        Private Function RegisterCertificate(ByVal file As String) As CLCHttpResponse
            Dim cert As X509Certificate2
            Try
                cert = New X509Certificate2(IO.File.ReadAllBytes(file))
            Catch ex As Exception
                Return Notice("認証エラー", "電子証明書のファイルを読み込めません。", "SU00S040")
            End Try
            If Expired(cert) Then Return Notice("認証エラー", "電子証明書の有効期間外です。", "SU00S040")
            Dim acc As XElement = Account()
            Dim system As XDocument = XDocument.Load(Path.Combine(m_Root, "reception.xml"))
            Dim receipt As String = NextReceipt(system)
            system.Save(Path.Combine(m_Root, "reception.xml"))
            Dim stamp As String = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
            acc.Elements("certificate").Remove()
            acc.AddFirst(New XElement("certificate", New XAttribute("subject", cert.Subject), New XAttribute("issuer", cert.Issuer),
                New XAttribute("serial", cert.SerialNumber), New XAttribute("notAfter", cert.NotAfter.ToString("s")), New XAttribute("registered", stamp)))
            acc.Document.Save(AccountFile())
            Return Result("SU00S050", "電子証明書の登録", {"電子証明書を登録しました。", "", ""}, acc,
                {{"利用者識別番号", m_UserId}, {"氏名又は名称", acc.@name}, {"受付番号", receipt}, {"受付日時", stamp}, {"発行者", cert.Issuer}})
        End Function

        ''' <summary>The result screen of a submission: title, three subtitles, status and items.</summary>
        Private Shared Function Result(ByVal screenId As String, ByVal title As String, ByVal subtitles As String(), ByVal acc As XElement, ByVal items As String(,)) As CLCHttpResponse
            Dim r As New CLCHttpResponse(screenId)
            r.Add("タイトル", title)
            r.Add("サブタイトル１", subtitles(0))
            r.Add("サブタイトル２", subtitles(1))
            r.Add("サブタイトル３", subtitles(2))
            r.Add("ステータス", acc.@status)
            For i As Integer = 0 To items.GetLength(0) - 1
                r.Add("項目見出し", items(i, 0))
                r.Add("項目内容", items(i, 1))
            Next
            Return r
        End Function

        ''' <summary>A registration of the account: rejected, a notice back to its screen; else the
        ''' values stored and a notice that leads to the menu.</summary>
        Private Function Register(ByVal screenId As String, ByVal rejection As String, ByVal done As String, ByVal ParamArray values As String()) As CLCHttpResponse
            If rejection IsNot Nothing Then Return Notice("入力エラー", rejection, screenId)
            Dim acc As XElement = Account()
            For i As Integer = 0 To values.Length - 1 Step 2
                acc.SetAttributeValue(values(i), values(i + 1))
            Next
            acc.Document.Save(AccountFile())
            Return Notice("登録完了", done, "SU00S020")
        End Function

        ''' <summary>Receipt numbers grow with time: year to millisecond, above the last one issued.</summary>
        Private Shared Function NextReceipt(ByVal system As XDocument) As String
            Dim receipt As Long = Math.Max(Long.Parse(Date.Now.ToString("yyyyMMddHHmmssfff")), CLng(system.Root.@lastReceipt) + 1)
            system.Root.SetAttributeValue("lastReceipt", receipt)
            Return receipt.ToString()
        End Function

        Private Function Browsable(ByVal acc As XElement, ByVal mail As XElement) As Boolean
            Return m_Authenticated OrElse (Not TaxAccountant.Contains(acc.@status) AndAlso mail.@restricted <> "1")
        End Function

        Private Shared Function Expired(ByVal cert As X509Certificate2) As Boolean
            Return Date.Now < cert.NotBefore OrElse Date.Now > cert.NotAfter
        End Function

        ''' <summary>The link of a document the mail holds ("" without one).</summary>
        Private Function Link(ByVal mail As XElement, ByVal kind As String) As String
            Dim file As String = mail.Attribute(kind)?.Value
            Return If(String.IsNullOrEmpty(file), "", m_UserId & "/" & file)
        End Function

        Private Shared Function FindMail(ByVal acc As XElement, ByVal no As String) As XElement
            Return acc.Elements("mail").FirstOrDefault(Function(m) m.@no = no)
        End Function

        Private Function AccountFile() As String
            Return Path.Combine(m_Root, m_UserId, "account.xml")
        End Function

        ''' <summary>The account of the session's user ID, read anew (Nothing if there is none).</summary>
        Private Function Account() As XElement
            If Not Regex.IsMatch(m_UserId, "^[0-9]{16}$") OrElse Not File.Exists(AccountFile()) Then Return Nothing
            Return XDocument.Load(AccountFile()).Root
        End Function
    End Class

End Namespace

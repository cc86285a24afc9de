''' <summary>
''' 印刷 in the message window (job 14): the selected mail or receipt goes through the print-form
''' engine to the cups-pdf printer PDF, whose PDF is read back. Also the rules of the detail that
''' the printed page rests on: lines of 156 Shift-JIS bytes, 22 rows, hidden lines.
''' </summary>
Public Class PrintTests
    Implements IDisposable

    Private Const UserId As String = "2300000000000001"
    Private ReadOnly pdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
    Private ReadOnly msgBox As String = New DssGetPath().GetMSGBoxFolderPath(UserId).Replace("\", "/")
    Private ReadOnly resBox As String = New DssGetPath().GetResBoxFolderPath(UserId).Replace("\", "/")
    Private box As frmDssMessageBox
    Private shown As List(Of String)
    Private dialogPrinters As String()

    Public Sub New()
        For Each folder As String In {msgBox, resBox}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        StartMainWindow().loginData.UserIDNumber = UserId
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using New DialogWatcher(DialogResult.OK)
            If box IsNot Nothing AndAlso Not box.IsDisposed Then box.Close()
            AppMain.MainForm.Close()
        End Using
    End Sub

    ''' <summary>A received mail as the e-Tax component stores it: caption and content pairs.</summary>
    Private Sub WriteMail(ByVal subTitle As String, ByVal ParamArray items As String())
        Dim lines As New List(Of String) From {"[メッセージボックス一覧]", "内容_メール通番=00001", "内容_未読フラグ=未",
            "内容_受付番号=20261215000001", "[メール詳細]", "タイトル=受信通知", "サブタイトル=" & subTitle,
            "メール詳細_詳細編集項目カウント=" & items.Length \ 2}
        For i As Integer = 0 To items.Length \ 2 - 1
            lines.Add("メール詳細_詳細編集項目_見出し_" & i & "=" & items(2 * i))
            lines.Add("メール詳細_詳細編集項目_内容_" & i & "=" & items(2 * i + 1))
        Next
        WriteSjis(Path.Combine(msgBox, "00001.txt"), lines.ToArray())
    End Sub

    ''' <summary>The message window as the main window opens it, with its first row selected and no message.</summary>
    Private Sub OpenWindow(ByVal mode As frmDssMessageBox.MSG_MODE)
        Using w As New DialogWatcher(DialogResult.OK)
            box = New frmDssMessageBox With {.MsgMode = mode}
            box.Show()
            Application.DoEvents()
            Assert.Empty(w.Messages)
        End Using
    End Sub

    ''' <summary>印刷, then PDF and OK in the print dialog: the PDF that arrives. shown holds the messages.</summary>
    Private Function Print() As String
        Directory.CreateDirectory(pdfFolder)
        Dim before As String() = Directory.GetFiles(pdfFolder, "*.pdf")
        Using w As New DialogWatcher(DialogResult.OK, AddressOf ChoosePdfPrinter)
            box.btnPrint.PerformClick()
            shown = w.Messages
        End Using
        For i As Integer = 1 To 300
            Dim arrived As String = Directory.GetFiles(pdfFolder, "*.pdf").Except(before).FirstOrDefault()
            If arrived IsNot Nothing AndAlso New FileInfo(arrived).Length > 0 Then
                Threading.Thread.Sleep(300)
                Return arrived
            End If
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Private Sub ChoosePdfPrinter(ByVal dialog As Form)
        Dim printers As ComboBox = dialog.Controls.OfType(Of GroupBox).SelectMany(Function(g) g.Controls.OfType(Of ComboBox)).First()
        dialogPrinters = printers.Items.Cast(Of Object).Select(Function(p) p.ToString()).ToArray()
        printers.SelectedItem = "PDF"
        dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    Private Function Run(ByVal program As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>The lines of the PDF's text with their spaces taken out, a form feed ending each page; the PDF is removed.</summary>
    Private Function Lines(ByVal pdf As String) As String()
        Dim pdfText As String = Run("pdftotext", "-layout -enc UTF-8 """ & pdf & """ -")
        File.Delete(pdf)
        Return pdfText.Split(ControlChars.Lf).Select(Function(l) l.Replace(" ", "")).Where(Function(l) l <> "").ToArray()
    End Function

    ''' <summary>Whether the PDF's page has ink within 0.8 mm of a point given in mm from its top left corner; the PDF is removed.</summary>
    Private Function Inked(ByVal pdf As String) As Func(Of Double, Double, Boolean)
        Dim image As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Run("pdftoppm", "-r 100 -gray -singlefile """ & pdf & """ " & image)
        File.Delete(pdf)
        Dim data As Byte() = File.ReadAllBytes(image & ".pgm")
        File.Delete(image & ".pgm")
        Dim header As String() = Text.Encoding.ASCII.GetString(data, 0, 30).Split({ControlChars.Lf, " "c}, 4)
        Dim width As Integer = CInt(header(1))
        Dim pixels As Integer = data.Length - width * CInt(header(2))
        Return Function(x, y) (From dx In Enumerable.Range(-3, 7) From dy In Enumerable.Range(-3, 7)
                               Select data(pixels + (CInt(y / 0.254) + dy) * width + CInt(x / 0.254) + dx)).Min() < 160
    End Function

    <Fact>
    Public Sub PrintingAMailGivesOnePageWithItsTextAndWorksTwice()
        WriteMail("受付システムからのお知らせです。<br />内容をご確認ください。", "提出先", "麹町税務署", "受付番号", "20261215000001", "手続名", "所得税及び復興特別所得税申告")
        OpenWindow(frmDssMessageBox.MSG_MODE.JUSHIN)

        For Each attempt As Integer In {1, 2}
            Dim page As String() = Lines(Print())
            Assert.Contains("PDF", dialogPrinters)
            Assert.Equal({"正常終了"}, shown)
            Assert.Equal({"メール詳細（受信通知）", "受付システムからのお知らせです。", "内容をご確認ください。", "提出先麹町税務署",
                          "受付番号20261215000001", "手続名所得税及び復興特別所得税申告", ControlChars.FormFeed}, page)
        Next
        Using w As New DialogWatcher(DialogResult.OK)
            box.Close()
            Assert.Empty(w.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PrintingTheReceiptShowsItsNumberedSubtitles()
        WriteSjis(Path.Combine(resBox, "20261215000001.TXT"), "[即時通知]", "タイトル=受付結果", "サブタイトル１=送信されたデータを受け付けました。",
                  "サブタイトル２=なお、後日エラーが判明した場合は別途お知らせします。", "サブタイトル３=", "項目見出し_0=受付番号", "項目内容_0=20261215000001")
        OpenWindow(frmDssMessageBox.MSG_MODE.SOKUJI)

        Dim page As String() = Lines(Print())

        Assert.Equal({"正常終了"}, shown)
        Assert.Equal({"メール詳細", "送信されたデータを受け付けました。", "なお、後日エラーが判明した場合は別途お知らせします。", "受付番号20261215000001", ControlChars.FormFeed}, page)
    End Sub

    <Fact>
    Public Sub ContentIsPrintedIn156ByteLinesWithoutSplittingACharacter()
        ' 1 + 80 x 2 bytes: the first line stops at 155 bytes, before the full-width character
        ' that would end at byte 157.
        WriteMail("", "摘要", "a" & New String("あ"c, 80))
        OpenWindow(frmDssMessageBox.MSG_MODE.JUSHIN)

        Dim page As String() = Lines(Print())

        Assert.Equal({"メール詳細（受信通知）", "摘要a" & New String("あ"c, 77), "あああ", ControlChars.FormFeed}, page)
    End Sub

    <Fact>
    Public Sub OnlyTheFirst22RowsArePrinted()
        ' Items 1 to 21 take a row each; item 22 starts in the last row and would wrap past it.
        Dim items As New List(Of String)
        For i As Integer = 1 To 23
            items.Add("項目" & i)
            items.Add(If(i = 22, New String("い"c, 100), "内容" & i))
        Next
        WriteMail("", items.ToArray())
        OpenWindow(frmDssMessageBox.MSG_MODE.JUSHIN)

        Dim page As String() = Lines(Print())

        Assert.Equal({"正常終了"}, shown)
        Assert.Equal(Enumerable.Range(1, 21).Select(Function(i) "項目" & i & "内容" & i), page.Skip(1).Take(21))
        Assert.Equal({"項目22" & New String("い"c, 78), ControlChars.FormFeed}, page.Skip(22))
        Assert.Equal("項目23", box.dgvMessageInfo.Rows(22).Cells(0).Value)
    End Sub

    <Fact>
    Public Sub LinesOfWrappedAndUnusedRowsAreHidden()
        ' The first item takes rows 1 and 2, the second row 3.
        WriteMail("", "摘要", New String("1"c, 200), "提出先", "麹町税務署")
        OpenWindow(frmDssMessageBox.MSG_MODE.JUSHIN)

        Dim ink As Func(Of Double, Double, Boolean) = Inked(Print())

        ' The form's rows are 9.5 mm high from 66 mm down, and its right edge is at 200 mm.
        Dim rowTop As Func(Of Integer, Double) = Function(row) 66 + (row - 1) * 9.5
        Assert.Equal({True, True, True, False, False}, {1, 2, 3, 4, 22}.Select(Function(row) ink(200, rowTop(row) + 4.75)))
        Assert.Equal({False, True, True, False}, {2, 3, 4, 5}.Select(Function(row) ink(120, rowTop(row))))
    End Sub
End Class

''' <summary>
''' The main window's own jobs: start, opening an XTX, help and exit (jobs 1, 2, 7 and 8).
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly startup As String = Application.StartupPath
    Private ReadOnly settingIni As String = Path.Combine(Application.StartupPath, "setting.ini")
    ''' <summary>
    ''' The original setting.ini is read when each test instance is built and written back in
    ''' Dispose, so a test may overwrite it freely.
    ''' </summary>
    Private ReadOnly savedSetting As String = File.ReadAllText(Path.Combine(Application.StartupPath, "setting.ini"), Text.Encoding.GetEncoding(932))
    Private ReadOnly work As String = NewWorkFolder()
    ''' <summary>
    ''' The db folder sits one level above the startup folder and holds cert.ini and yoshiki.ini.
    ''' </summary>
    Private ReadOnly dbFolder As String = Path.Combine(Path.GetDirectoryName(Application.StartupPath), "db")

    Public Sub New()
        ' Deleting the local ini makes each test start without saved position, folders or flags.
        If File.Exists(LocalIniPath()) Then File.Delete(LocalIniPath())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllText(settingIni, savedSetting, Text.Encoding.GetEncoding(932))
        CloseMainWindow()
    End Sub

    ''' <summary>An XTX of the sample procedure with the given form tag and taxpayer.</summary>
    Private Function WriteXtx(ByVal name As String, Optional ByVal formTag As String = "KOA020", Optional ByVal root As String = "DATA") As String
        Dim filePath As String = Path.Combine(work, name)
        ' root and formTag let a test spoil the file: a root other than DATA, or a form tag that
        ' is not supported, gets the file rejected.
        File.WriteAllText(filePath, "<?xml version=""1.0"" encoding=""UTF-8""?><" & root & "><RSH0010 id=""RSH0010""><CONTENTS>" &
                          "<IT><NOZEISHA_ID>2300000000000001</NOZEISHA_ID><NOZEISHA_NM>国税　太郎</NOZEISHA_NM></IT>" &
                          "<" & formTag & "/></CONTENTS></RSH0010></" & root & ">")
        Return filePath
    End Function

    <Fact>
    Public Sub StartReadsSettingsLogsAndOpensAtSavedPosition()
        Dim logPath As String = Path.Combine(work, "belvirix.log")
        ' The settings are written before StartMainWindow because the window reads them when it
        ' starts.
        WriteSjis(settingIni, "[DEBUG]", "log=" & logPath, "[HELP]", "main=")
        WriteSjis(LocalIniPath(), "[SYSTEM]", "x=123", "y=45")

        Dim main As frmDssMain = StartMainWindow()

        Assert.Equal(New Drawing.Point(123, 45), main.Location)
        Assert.Contains("ツール起動", File.ReadAllText(logPath, Text.Encoding.GetEncoding(932)))
    End Sub

    <Fact>
    Public Sub StartWithoutADefinitionOrCommunicationFileShowsItsMessageAndEnds()
        WriteSjis(LocalIniPath(), "[SYSTEM]", "yoshiki_limit=Y")
        ' Each file is moved away in turn and always restored in Finally, so one failing case
        ' cannot break the other cases or later tests.
        For Each missing As String In {Path.Combine(dbFolder, "cert.ini"), Path.Combine(dbFolder, "yoshiki.ini"), Path.Combine(startup, "CLCommunication.ini")}
            File.Move(missing, missing & ".off")
            Try
                Using w As New DialogWatcher(DialogResult.OK)
                    ' The window disposes itself instead of showing, and its single message names
                    ' the missing file.
                    Assert.True(StartMainWindow().IsDisposed)
                    Assert.Contains(Path.GetFileName(missing), w.Messages.Single())
                End Using
            Finally
                File.Move(missing & ".off", missing)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub StartArgumentOpensTheXtx()
        Dim main As frmDssMain = StartMainWindow(WriteXtx("a.xtx"))

        Assert.Equal("国税　太郎", main.lblNozeisha2.Text)
        Assert.Equal("所得税及び復興特別所得税申告", main.lblTetsuzuki2.Text)
        ' The XTX written here has no signature element, so the signature count reads 0.
        Assert.Equal("0", main.lblSignature2.Text)
        Assert.Equal("2300000000000001", main.txtUserIDNumber.Text)
        ' certData.XTXFilePath points to a working copy, which exists while the window is open;
        ' the exit test shows it deleted on exit.
        Assert.True(File.Exists(main.certData.XTXFilePath))
    End Sub

    <Fact>
    Public Sub ReferenceButtonOpensTheChosenXtx()
        Dim xtx As String = WriteXtx("b.xtx")
        Dim main As frmDssMain = StartMainWindow()
        Using New DialogWatcher(DialogResult.OK, Sub(f) ChooseFile(f, xtx))
            main.btnReference.PerformClick()
        End Using

        Assert.Equal(xtx, main.txtDataFile.Text)
        Assert.Equal("国税　太郎", main.lblNozeisha2.Text)
    End Sub

    ''' <summary>Drops the file on the window as the desktop does.</summary>
    Private Shared Sub DropOn(ByVal main As frmDssMain, ByVal filePath As String)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {filePath})
        ' OnDragDrop is protected, so it is invoked by reflection with a Copy drag that carries
        ' the path as a FileDrop.
        GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
    End Sub

    <Fact>
    Public Sub DroppedXtxIsOpened()
        Dim xtx As String = WriteXtx("drop.xtx")
        Dim main As frmDssMain = StartMainWindow()
        DropOn(main, xtx)

        Assert.Equal(xtx, main.txtDataFile.Text)
        Assert.Equal("2300000000000001", main.txtUserIDNumber.Text)
    End Sub

    <Fact>
    Public Sub OpeningAnotherFileWhileASignedOneIsUnsentAsksFirst()
        Dim signed As String = WriteXtx("signed.xtx")
        Dim main As frmDssMain = StartMainWindow(signed)
        ' Setting IsEditingFile by hand makes the window treat the open file as signed and unsent.
        main.certData.IsEditingFile = True
        Dim other As String = WriteXtx("other.xtx")

        ' Cancel keeps the current file; the OK answer below then opens the other file and clears
        ' IsEditingFile.
        Using w As New DialogWatcher(DialogResult.Cancel)
            DropOn(main, other)
            Assert.StartsWith("署名添付をした未送信のファイルがあります。", w.Messages.Single())
        End Using
        Assert.Equal(signed, main.txtDataFile.Text)

        Using New DialogWatcher(DialogResult.OK)
            DropOn(main, other)
        End Using
        Assert.Equal(other, main.txtDataFile.Text)
        Assert.False(main.certData.IsEditingFile)
    End Sub

    <Fact>
    Public Sub RejectedFilesShowTheirMessages()
        Dim notXtx As String = Path.Combine(work, "a.txt")
        File.WriteAllText(notXtx, "<DATA/>")
        WriteSjis(LocalIniPath(), "[SYSTEM]", "yoshiki_limit=Y")
        ' Each rejected file is mapped to text its message must contain: the wrong extension, the
        ' wrong root element and a form tag that is not supported.
        Dim cases As New Dictionary(Of String, String) From {
            {notXtx, "電子申請のデータ形式ではありません。" & vbCrLf & vbCrLf},
            {WriteXtx("bad.xtx", root:="ROOT"), "ゆりかご倶楽部"},
            {WriteXtx("c.xtx", formTag:="ZZZ999"), "未対応の様式"}}

        For Each c In cases
            Using w As New DialogWatcher(DialogResult.OK)
                Dim main As frmDssMain = StartMainWindow(c.Key)
                Assert.Contains(c.Value, w.Messages.Single())
                Assert.Equal("", main.txtDataFile.Text)
                ' Each case starts its own window, so that window is disposed here.
                main.Dispose()
            End Using
        Next
    End Sub

    <Fact>
    Public Sub HelpOpensTheAddressWithTheDefaultProgram()
        WriteSjis(settingIni, "[DEBUG]", "log=", "[HELP]", "main=https://help.example/belvirix")
        DefaultProgram.Install()
        StartMainWindow().btnHelp.PerformClick()
        Assert.True(DefaultProgram.WasOpened("https://help.example/belvirix"))
    End Sub

    <Fact>
    Public Sub HelpWithoutAddressShowsId022()
        WriteSjis(settingIni, "[DEBUG]", "log=")
        Dim main As frmDssMain = StartMainWindow()
        Using w As New DialogWatcher(DialogResult.OK)
            main.btnHelp.PerformClick()
            ' With no HELP address the click shows one message instead of opening anything.
            Assert.Single(w.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ExitSavesFoldersAndPositionLogsAndEmptiesTheEditFolder()
        Dim logPath As String = Path.Combine(work, "exit.log")
        WriteSjis(settingIni, "[DEBUG]", "log=" & logPath)
        Dim main As frmDssMain = StartMainWindow(WriteXtx("d.xtx"))
        ' The window is moved so that the position saved on exit can be checked.
        main.Location = New Drawing.Point(200, 100)
        Dim editCopy As String = main.certData.XTXFilePath

        Using w As New DialogWatcher(DialogResult.OK)
            ' Exit first asks for confirmation; answering OK lets it save the folders and position
            ' to the local ini, delete the working copy and log the end.
            main.btnEnd.PerformClick()
            Assert.Equal("アプリケーションを終了します。", w.Messages.Single())
        End Using

        Dim ini As String = File.ReadAllText(LocalIniPath(), Text.Encoding.GetEncoding(932))
        Assert.Contains("xtxfolder=", ini)
        Assert.Contains("certfolder=", ini)
        Assert.Contains("x=200", ini)
        Assert.Contains("y=100", ini)
        Assert.False(File.Exists(editCopy))
        Assert.Contains("ツール終了", File.ReadAllText(logPath, Text.Encoding.GetEncoding(932)))
    End Sub

End Class

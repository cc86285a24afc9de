Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Closes the modal dialogs that the program opens during a test, so that no test waits on one.
''' MessageBoxes get the given answer and their texts are kept in Messages; any other modal form
''' is handed to the handler, which answers it (for example by setting its fields and closing it).
''' </summary>
Public Class DialogWatcher
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Property Answer As DialogResult
    Private ReadOnly handler As Action(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}
    Private ReadOnly seen As New HashSet(Of Form)

    Public Sub New(ByVal answer As DialogResult, Optional ByVal handler As Action(Of Form) = Nothing)
        Me.Answer = answer
        Me.handler = handler
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse Not f.Modal OrElse seen.Contains(f) Then Continue For
            seen.Add(f)
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = Answer
            ElseIf handler IsNot Nothing Then
                handler(f)
            End If
        Next
        seen.RemoveWhere(Function(f) Not f.Visible)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class

''' <summary>
''' The user's and the machine's folders of the program, emptied before each test that uses them.
''' </summary>
Public Module TestFolders

    ''' <summary>belvirix.ini of the user (SpecialFolder.ApplicationData)</summary>
    Public Function LocalIniPath() As String
        Return New DssGetPath().GetLocalSettingFilePath().Replace("\", "/")
    End Function

    ''' <summary>
    ''' A new empty folder for a test's own files.
    ''' </summary>
    Public Function NewWorkFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "belvirix-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Writes a file as the program's ini files are kept: Shift-JIS with CRLF line ends.
    ''' </summary>
    Public Sub WriteSjis(ByVal filePath As String, ByVal ParamArray lines As String())
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        File.WriteAllText(filePath, String.Join(vbCrLf, lines) & vbCrLf, Text.Encoding.GetEncoding(932))
    End Sub

    ''' <summary>Shows the main window as Sub Main does, with the given start argument.</summary>
    Public Function StartMainWindow(Optional ByVal argument As String = "") As frmDssMain
        AppMain.MainForm = New frmDssMain
        AppMain.MainForm.dropCertFile = argument
        AppMain.MainForm.Show()
        Application.DoEvents()
        Return AppMain.MainForm
    End Function

    ''' <summary>Closes the main window a test left open, answering its exit confirmation.</summary>
    Public Sub CloseMainWindow()
        If AppMain.MainForm IsNot Nothing AndAlso Not AppMain.MainForm.IsDisposed Then
            Using New DialogWatcher(DialogResult.OK)
                AppMain.MainForm.Close()
            End Using
        End If
    End Sub

    ''' <summary>Types the file name into the open or save dialog and presses its open button.</summary>
    Public Sub ChooseFile(ByVal dialog As Form, ByVal filePath As String)
        Dim controls As List(Of Control) = AllControls(dialog)
        controls.OfType(Of ComboBox).First(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = filePath
        controls.OfType(Of Button).First(Function(b) b.Visible AndAlso b.Enabled AndAlso dialog.AcceptButton Is b).PerformClick()
    End Sub

    Private Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

End Module

''' <summary>
''' The system's default program, as the program reaches it through Process.Start (xdg-open):
''' replaced for the tests by a script that only records what it was asked to open.
''' </summary>
Public Module DefaultProgram

    Private ReadOnly record As String = Path.Combine(Path.GetTempPath(), "belvirix-opened-" & Process.GetCurrentProcess().Id & ".txt")

    <Runtime.InteropServices.DllImport("libc")>
    Private Function chmod(ByVal path As String, ByVal mode As Integer) As Integer
    End Function

    '''<summary>Puts the recording script first on PATH; call before the program opens anything.</summary>
    Public Sub Install()
    End Sub

    Sub New()
        Dim bin As String = NewWorkFolder()
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & record & "'" & vbLf)
        chmod(Path.Combine(bin, "xdg-open"), &O755)
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    ''' <summary>Whether the default program was asked to open something ending so, waiting briefly for it.</summary>
    Public Function WasOpened(ByVal ending As String) As Boolean
        For i As Integer = 1 To 50
            If File.Exists(record) AndAlso File.ReadAllLines(record).Any(Function(o) o.EndsWith(ending)) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

End Module

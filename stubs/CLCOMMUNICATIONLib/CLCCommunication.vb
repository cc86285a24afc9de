' Stand-in for the e-Tax communication component (CLCOMMUNICATIONLib), written from what
' DssEtaxCommunication calls. Not the component's own code. The reception system it talks to is
' the stand-in in ReceptionSession.vb; CLCommunication.ini names its data folder.

Namespace CLCOMMUNICATIONLib

    Public Interface CLIHttpRequest
        Sub SetParameter(ByVal name As String, ByVal value As Object)
    End Interface

    Public Interface CLIHttpResponse
        ''' <summary>The value of the current screen; a name the screen does not carry throws.</summary>
        Function GetValue(ByVal name As String, Optional ByVal index As Integer = 0) As String
    End Interface

    ' One request and one response object serve every screen, as the caller keeps them in fields
    ' typed by screen (the detail screen, for one, is read as SU00S100, SU00S280 and SU00S290).
    Public Interface CLCHttpRequestSU00S010 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S020 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S030 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S040 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S050 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S070 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S080 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S090 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S100 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S140 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S150 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S160 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S180 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S190 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S200 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S210 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S240 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S250 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S280 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S290 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S760 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpRequestSU00S770 : Inherits CLIHttpRequest : End Interface
    Public Interface CLCHttpResponseSU00S010 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S020 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S030 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S040 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S050 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S070 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S080 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S090 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S100 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S140 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S150 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S160 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S180 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S190 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S200 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S210 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S240 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S250 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S260 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S270 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S280 : Inherits CLIHttpResponse : End Interface
    Public Interface CLCHttpResponseSU00S290 : Inherits CLIHttpResponse : End Interface

    ''' <summary>A request: its ID (XU00Snnn...) and the parameters set on it.</summary>
    Public Class CLCHttpRequest
        Implements CLCHttpRequestSU00S010, CLCHttpRequestSU00S020, CLCHttpRequestSU00S030, CLCHttpRequestSU00S040,
            CLCHttpRequestSU00S050, CLCHttpRequestSU00S070, CLCHttpRequestSU00S080, CLCHttpRequestSU00S090,
            CLCHttpRequestSU00S100, CLCHttpRequestSU00S140, CLCHttpRequestSU00S150, CLCHttpRequestSU00S160,
            CLCHttpRequestSU00S180, CLCHttpRequestSU00S190, CLCHttpRequestSU00S200, CLCHttpRequestSU00S210,
            CLCHttpRequestSU00S240, CLCHttpRequestSU00S250, CLCHttpRequestSU00S280, CLCHttpRequestSU00S290,
            CLCHttpRequestSU00S760, CLCHttpRequestSU00S770

        Friend ReadOnly Id As String
        Friend ReadOnly Parameters As New Dictionary(Of String, Object)

        Friend Sub New(ByVal id As String)
            Me.Id = id
        End Sub

        Public Sub SetParameter(ByVal name As String, ByVal value As Object) Implements CLIHttpRequest.SetParameter
            Parameters(name) = value
        End Sub

        ''' <summary>A parameter as text; an absent one is empty.</summary>
        Friend Function Text(ByVal name As String) As String
            Return If(Parameters.ContainsKey(name), CStr(Parameters(name)), "")
        End Function
    End Class

    ''' <summary>A screen of the reception system: its named values, each a list, and for a data
    ''' screen the file of the data that SaveResponseXml writes.</summary>
    Public Class CLCHttpResponse
        Implements CLCHttpResponseSU00S010, CLCHttpResponseSU00S020, CLCHttpResponseSU00S030, CLCHttpResponseSU00S040,
            CLCHttpResponseSU00S050, CLCHttpResponseSU00S070, CLCHttpResponseSU00S080, CLCHttpResponseSU00S090,
            CLCHttpResponseSU00S100, CLCHttpResponseSU00S140, CLCHttpResponseSU00S150, CLCHttpResponseSU00S160,
            CLCHttpResponseSU00S180, CLCHttpResponseSU00S190, CLCHttpResponseSU00S200, CLCHttpResponseSU00S210,
            CLCHttpResponseSU00S240, CLCHttpResponseSU00S250, CLCHttpResponseSU00S260, CLCHttpResponseSU00S270,
            CLCHttpResponseSU00S280, CLCHttpResponseSU00S290

        Friend ReadOnly ScreenId As String
        Friend Document As String
        Private ReadOnly m_Values As New Dictionary(Of String, List(Of String))

        Friend Sub New(ByVal screenId As String)
            Me.ScreenId = screenId
            Add("画面ＩＤ", screenId)
        End Sub

        ''' <summary>Appends a value to a name; Nothing stands for an entry that lacks the value.</summary>
        Friend Sub Add(ByVal name As String, ByVal value As String)
            If Not m_Values.ContainsKey(name) Then m_Values(name) = New List(Of String)
            m_Values(name).Add(value)
        End Sub

        Public Function GetValue(ByVal name As String, Optional ByVal index As Integer = 0) As String Implements CLIHttpResponse.GetValue
            If Not m_Values.ContainsKey(name) OrElse index < 0 OrElse index >= m_Values(name).Count OrElse m_Values(name)(index) Is Nothing Then
                Throw New ArgumentException("画面 " & ScreenId & " に項目がありません: " & name & "(" & index & ")")
            End If
            Return m_Values(name)(index)
        End Function
    End Class

    ''' <summary>One session with the reception system, pointed at it by CLCommunication.ini.</summary>
    Public Class CLCCommunication
        ''' <summary>Full path of CLCommunication.ini.</summary>
        Public Property AttestationUrl As String
        Private m_Session As ReceptionSession
        Private m_Request As CLCHttpRequest
        Private m_Response As CLCHttpResponse

        Public Function CreateRequest(ByVal requestId As String, ByVal reserved As Object) As CLCHttpRequest
            m_Request = New CLCHttpRequest(requestId)
            Return m_Request
        End Function

        ''' <summary>Sends the request made last and returns the screen ID of the answer.</summary>
        Public Function Send() As String
            If m_Request Is Nothing Then Throw New InvalidOperationException("送信する要求がありません。")
            If m_Session Is Nothing Then m_Session = New ReceptionSession(DataFolder())
            Dim request As CLCHttpRequest = m_Request
            m_Request = Nothing
            m_Response = m_Session.Handle(request)
            Return m_Response.ScreenId
        End Function

        Public Function GetResponse() As CLCHttpResponse
            Return m_Response
        End Function

        ''' <summary>Fetches the document a link of the current session names.</summary>
        Public Sub DownloadFile(ByVal link As String, ByVal path As String, ByVal reserved As Object)
            If m_Session Is Nothing Then Throw New InvalidOperationException("受付システムに接続していません。")
            File.Copy(m_Session.Document(link), LocalPath(path), True)
        End Sub

        ''' <summary>Writes the data of the current data screen.</summary>
        Public Sub SaveResponseXml(ByVal path As String)
            If m_Response Is Nothing OrElse m_Response.Document Is Nothing Then
                Throw New InvalidOperationException("現在の画面にはデータがありません。")
            End If
            File.Copy(m_Response.Document, LocalPath(path), True)
        End Sub

        ''' <summary>Authenticates the message box with the card in the IC-card reader stand-in:
        ''' ICCard\&lt;CSP name&gt;.p12 beside the exe, with an empty password.</summary>
        Public Function MessageBoxAuthorityCheckWithICCard(ByVal cspName As String, ByVal reserved As Object) As String
            Dim card As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ICCard", cspName & ".p12")
            Return Authenticate(card, "", If(File.Exists(card), "ICカードを読み取れません。", "ICカードが挿入されていません。"))
        End Function

        Public Function MessageBoxAuthorityCheckWithCert(ByVal path As String, ByVal password As String, ByVal reserved As Object) As String
            Return Authenticate(LocalPath(path), password, "電子証明書を読み込めません。パスワードが正しくないか、PKCS#12 形式のファイルではありません。")
        End Function

        ''' <summary>Sends the pending authentication request with the certificate read from a
        ''' PKCS#12 file, or with the reason it could not be read.</summary>
        Private Function Authenticate(ByVal p12 As String, ByVal password As String, ByVal failure As String) As String
            If m_Request Is Nothing Then Throw New InvalidOperationException("送信する要求がありません。")
            Try
                m_Request.SetParameter("certificate", New X509Certificate2(File.ReadAllBytes(p12), password))
            Catch ex As Exception
                m_Request.SetParameter("error", failure)
            End Try
            Return Send()
        End Function

        ''' <summary>The data folder named by [SERVER] DataFolder (relative: under the user's
        ''' application-data folder), filled from [SERVER] SampleFolder (relative: beside the ini)
        ''' on first use.</summary>
        Private Function DataFolder() As String
            Dim ini As String = LocalPath(AttestationUrl)
            Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), LocalPath(Setting(ini, "DataFolder")))
            If Not Directory.Exists(folder) Then
                Dim sample As String = Path.Combine(Path.GetDirectoryName(ini), LocalPath(Setting(ini, "SampleFolder")))
                If Not Directory.Exists(sample) Then Throw New DirectoryNotFoundException("受付システムの見本データがありません: " & sample)
                For Each f As String In Directory.GetFiles(sample, "*", SearchOption.AllDirectories)
                    Dim target As String = Path.Combine(folder, f.Substring(sample.Length).TrimStart(Path.DirectorySeparatorChar))
                    Directory.CreateDirectory(Path.GetDirectoryName(target))
                    File.Copy(f, target)
                Next
            End If
            Return folder
        End Function

        Private Shared Function Setting(ByVal ini As String, ByVal key As String) As String
            Dim inServer As Boolean = False
            For Each line As String In File.ReadAllLines(ini, Text.Encoding.GetEncoding(932))
                line = line.Trim()
                If line.StartsWith("[") Then
                    inServer = String.Equals(line, "[SERVER]", StringComparison.OrdinalIgnoreCase)
                ElseIf inServer AndAlso line.IndexOf("="c) > 0 AndAlso String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(line.IndexOf("="c) + 1).Trim()
                End If
            Next
            Throw New InvalidOperationException("CLCommunication.ini の [SERVER] に " & key & " がありません。")
        End Function

        ''' <summary>A path from the caller, which writes Windows separators.</summary>
        Friend Shared Function LocalPath(ByVal p As String) As String
            Return p.Replace("\"c, Path.DirectorySeparatorChar)
        End Function
    End Class

    Public Class CLCCommunicationClass
        Inherits CLCCommunication
    End Class

End Namespace

' Appends timestamped messages to a text file whose path lives in a shared field, so every caller
' logs to the same file; SetLogPath must run before PutLog writes anything.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.DateAndTime

''' <summary>
''' ログ出力クラス
''' </summary>
Public Class Logger

    ''' <summary>ログファイルパス</summary>
    Public Shared m_LogPath As String

    Public Sub New()

        ' Resets the shared path, so creating any instance turns logging off until SetLogPath runs
        ' again.
        m_LogPath = String.Empty

    End Sub

    ''' <summary>
    ''' ログファイルパスセット
    ''' </summary>
    Public Shared Sub SetLogPath(ByVal strLogPath As String)

        m_LogPath = strLogPath

    End Sub

    ''' <summary>
    ''' ログ出力
    ''' </summary>
    Public Shared Sub PutLog(ByVal strLogMsg As String)

        Dim _streamWrite As StreamWriter = Nothing
        Dim strWriteMsg As String

        If String.IsNullOrEmpty(m_LogPath) Then
            Exit Sub
        End If

        ' Errors while opening or writing are swallowed, so logging never throws to the caller.
        Try
            _streamWrite = New StreamWriter(m_LogPath, True, Encoding.GetEncoding("Shift-JIS"))
            strWriteMsg = "[" & Now().ToString("yyyy/MM/dd HH:mm:ss:fff") & "] "
            _streamWrite.WriteLine(strWriteMsg & strLogMsg)
        Catch ex As Exception

        Finally

            If _streamWrite IsNot Nothing Then
                _streamWrite.Close()
            End If

        End Try

    End Sub

End Class

Imports System.Text

''' <summary>
''' 共通処理
''' </summary>
Public Class CommonUtil

    ''' <summary>
    ''' Shift-JISのバイト数で文字列の一部を取り出す。全角文字を途中で切らないため、
    ''' 戻り値のバイト数は指定より少ないことがある
    ''' </summary>
    ''' <param name="str">対象文字列</param>
    ''' <param name="start">開始バイト位置（1から）</param>
    ''' <param name="length">取り出すバイト数</param>
    Public Shared Function MidB(ByVal str As String, ByVal start As Integer, ByVal length As Integer) As String
        ' Positions are counted in Shift-JIS bytes, so a full-width character takes two positions:
        ' MidB("aあb", 2, 2) skips "a", takes "あ" and then stops before "b".
        Dim sjis As Encoding = Encoding.GetEncoding("Shift-JIS")
        Dim result As New StringBuilder
        Dim pos As Integer = 1
        Dim taken As Integer = 0
        For Each c As Char In str
            Dim size As Integer = sjis.GetByteCount(c)
            ' A character that begins before start is skipped whole, even if its bytes reach past
            ' start: MidB("あb", 2, 1) returns "b".
            If pos >= start Then
                ' The loop stops at the first character that would go past length, so the result
                ' never ends in half a character.
                If taken + size > length Then Exit For
                result.Append(c)
                taken += size
            End If
            pos += size
        Next
        Return result.ToString
    End Function

    ''' <summary>
    ''' 既定のプログラムでファイルまたはアドレスを開く。Monoのシェル実行は既定のプログラムに渡らない
    ''' ため、Windows以外ではxdg-openを起動し、パスの区切り\は/として渡す
    ''' </summary>
    Public Shared Sub OpenWithDefaultProgram(ByVal target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' Quoting the target keeps a path that contains spaces as one argument to xdg-open.
            Process.Start(New ProcessStartInfo("xdg-open", """" & target.Replace("\", "/") & """") With {.UseShellExecute = False})
        Else
            Process.Start(target)
        End If
    End Sub

End Class

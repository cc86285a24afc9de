''' <summary>
''' 国税庁受付システムMSGBOXファイルのFormItem要素一覧
''' </summary>
''' <remarks></remarks>
Public Class DssMessageDataList
    Inherits ArrayList
#Region "Constructor"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

#End Region

#Region "Method"

    ''' <summary>
    ''' 項目情報の追加
    ''' </summary>
    ''' <param name="key">KEY値</param>
    ''' <param name="value">対応するVALUE値</param>
    ''' <remarks></remarks>
    Public Sub AddItem(ByVal key As String, ByVal value As String)
        ' This overload always marks the item visible; use the Boolean overload to add a hidden
        ' item.
        Dim item As New DssMessageData(key, value, True)
        Me.Add(item)
    End Sub

    ''' <summary>
    ''' 項目情報の追加(表示非表示設定のみ)
    ''' </summary>
    ''' <param name="key">KEY値</param>
    ''' <param name="visible">表示する場合はTrue</param>
    ''' <remarks></remarks>
    Public Sub AddItem(ByVal key As String, ByVal visible As Boolean)
        ' The value is left empty, so such items carry only a key and visibility.
        Dim item As New DssMessageData(key, String.Empty, visible)
        Me.Add(item)
    End Sub

    ''' <summary>
    ''' 指定されたKEY値 + SubIndex(ZENKAKU)が格納されている項目情報を取得する<BR/>
    ''' SubIndexが0の場合はKEY値のみで検索を行う
    ''' </summary>
    ''' <param name="key">KEY値</param>
    ''' <param name="subIndex">Subインデックス番号</param>
    ''' <returns>項目情報(対象が存在しない場合はNothing)</returns>
    ''' <remarks></remarks>
    Public Function GetKeyItem(ByVal key As String, Optional ByVal subIndex As Integer = 0) As DssMessageData

        Dim findKey As String
        ' A subIndex of 0 searches the bare key; any other value, negatives included, is appended
        ' in half-width digits, e.g. key "Name" and 2 give "Name2".
        If subIndex = 0 Then
            findKey = key
        Else
            findKey = key & subIndex.ToString
        End If
        Dim work As DssMessageData
        ' Linear scan in insertion order where the first match wins, so with duplicate keys the
        ' earliest added item is returned; every element must be a DssMessageData or the cast
        ' fails.
        For i As Integer = 0 To Me.Count - 1
            work = CType(Me.Item(i), DssMessageData)
            If work.Key = findKey Then
                Return work
            End If
        Next
        ' Retries with full-width digits via StrConv in the Japanese locale, e.g. "Name" and 12
        ' become "Name１２"; negative indexes skip this pass and return Nothing.
        If subIndex > 0 Then
            '全角の番号で再度検索を行う
            findKey = key & StrConv(subIndex.ToString, vbWide, &H411)
            For i As Integer = 0 To Me.Count - 1
                work = CType(Me.Item(i), DssMessageData)
                If work.Key = findKey Then
                    Return work
                End If
            Next
        End If
        Return Nothing

    End Function

#End Region
End Class

''' <summary>
''' 国税庁受付システムMSGBOXファイルのFormItem要素１件分
''' </summary>
''' <remarks></remarks>
Public Class DssMessageData

#Region "Parameter"
    ''' <summary>
    ''' FormItemKey
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Key As String
    
    ''' <summary>
    ''' FormItemValue
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Value As String

    ''' <summary>
    ''' 表示対象となるKEY値か
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Visible As Boolean


#End Region

#Region "Constructor"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="key">KEY値</param>
    ''' <param name="value">対応するVALUE値</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal key As String, ByVal value As String, ByVal visible As Boolean)
        ' Values are fixed here, and the properties are read-only. Changing an item means
        ' replacing it in the list.
        m_Key = key
        m_Value = value
        ' Each construction writes one log line with the key, the value and the visibility, so
        ' values passed in here end up in the log.
        m_Visible = visible

        '処理ログ	日時	処理ID	内容
        Logger.PutLog("Add Form Item Key[" & key & "] Value[" & value & "] Visible[" & visible.ToString() & "]")

    End Sub

#End Region

#Region "Property"
    ''' <summary>
    ''' KEY値
    ''' </summary>
    ''' <value>項目KEY</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Key() As String
        Get
            Return m_Key
        End Get

    End Property

    ''' <summary>
    ''' VALUE値
    ''' </summary>
    ''' <value>項目に設定されているVALUE値</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Value() As String
        Get
            Return m_Value
        End Get
    End Property

    ''' <summary>
    ''' 表示対象となる項目か
    ''' </summary>
    ''' <value>表示する場合はTrue</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
    End Property

#End Region

End Class

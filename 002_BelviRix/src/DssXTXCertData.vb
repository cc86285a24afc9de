''' <summary>
''' 選択された項目及びファイルに関する情報をまとめる
''' </summary>
''' <remarks></remarks>
Public Class DssXTXCertData

#Region "Public Parameter"
    ''' <summary>
    ''' 手続コード
    ''' </summary>
    ''' <remarks></remarks>
    Private m_TetsuzukiID As String = ""

    ''' <summary>
    ''' 手続名
    ''' </summary>
    ''' <remarks></remarks>
    Private m_TetsuzukiName As String = ""

    ''' <summary>
    ''' 必要署名数
    ''' </summary>
    ''' <remarks></remarks>
    Private m_SigunatureNum As Integer = 0

    ''' <summary>
    ''' 署名者(単体)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_SigunatureUser As String = ""

    ''' <summary>
    ''' 納税者識別番号
    ''' </summary>
    ''' <remarks></remarks>
    Private m_NozeishaID As String = ""

    ''' <summary>
    ''' 納税者氏名
    ''' </summary>
    ''' <remarks></remarks>
    Private m_NozeishaName As String = ""

    ''' <summary>
    ''' 税理士識別番号
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ZeirishiID As String = ""

    ''' <summary>
    ''' 添付されている署名済み申請ファイル
    ''' </summary>
    ''' <remarks></remarks>
    Private m_XTXFilePath As String = ""

    ''' <summary>
    ''' 添付されているファイルが表示済みフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private m_IsEditingFile As Boolean = False

#End Region


#Region "Property"
    ''' <summary>
    ''' 手続コードを取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TetsuzukiID() As String
        Get
            ' Properties without an access modifier are Public by default in a VB class.
            Return m_TetsuzukiID
        End Get
        Set(ByVal value As String)
            m_TetsuzukiID = value
        End Set
    End Property

    ''' <summary>
    ''' 手続名を取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TetsuzukiName() As String
        Get
            Return m_TetsuzukiName
        End Get
        Set(ByVal value As String)
            m_TetsuzukiName = value
        End Set
    End Property

    ''' <summary>
    ''' 必要署名数を取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property SigunatureNum() As Integer
        Get
            Return m_SigunatureNum
        End Get
        Set(ByVal value As Integer)
            ' No range check, so zero and negative signature counts are stored as given.
            m_SigunatureNum = value
        End Set
    End Property

    ''' <summary>
    ''' 署名者(単体)を取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property SigunatureUser() As String
        Get
            Return m_SigunatureUser
        End Get
        Set(ByVal value As String)
            m_SigunatureUser = value
        End Set
    End Property

    ''' <summary>
    ''' 納税者識別番号を取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property NozeishaID() As String
        Get
            Return m_NozeishaID
        End Get
        Set(ByVal value As String)
            ' The setters accept Nothing, so these strings can read Nothing even though Clear and
            ' the initializers use "".
            m_NozeishaID = value
        End Set
    End Property

    ''' <summary>
    ''' 納税者氏名を取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property NozeishaName() As String
        Get
            Return m_NozeishaName
        End Get
        Set(ByVal value As String)
            m_NozeishaName = value
        End Set
    End Property

    ''' <summary>
    ''' 税理士識別番号を取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZeirishiID() As String
        Get
            Return m_ZeirishiID
        End Get
        Set(ByVal value As String)
            m_ZeirishiID = value
        End Set
    End Property

    ''' <summary>
    ''' 添付されている署名済み申請ファイルパスを取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property XTXFilePath() As String
        Get
            Return m_XTXFilePath
        End Get
        Set(ByVal value As String)
            m_XTXFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' 添付されているファイルが表示済みならTrueを取得・設定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property IsEditingFile() As Boolean
        Get
            ' Clear resets this to False along with the other fields.
            Return m_IsEditingFile
        End Get
        Set(ByVal value As Boolean)
            m_IsEditingFile = value
        End Set
    End Property

#End Region

#Region "New"
    Public Sub New()
        ' Clear sets the same values as the field initializers, so a new instance and a cleared
        ' one are identical.
        Clear()
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' データの初期化を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Every field must be reset here; a newly added field needs its own line, or its value
        ' survives Clear.
        m_TetsuzukiID = ""
        m_TetsuzukiName = ""
        m_SigunatureNum = 0
        m_SigunatureUser = ""
        m_NozeishaID = ""
        m_NozeishaName = ""
        m_ZeirishiID = ""
        m_XTXFilePath = ""
        m_IsEditingFile = False
    End Sub

#End Region

End Class

''' <summary>
''' Holds one login's user ID, password and communication instance. The strings start as "" rather
''' than Nothing, but the setters accept any value without checks.
''' </summary>
Public Class DssLoginData

#Region "PublicParameter"
    ''' <summary>
    ''' 利用者識別番号
    ''' </summary>
    ''' <remarks></remarks>
    Private m_UserIDNumber As String = ""

    ''' <summary>
    ''' パスワード
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Password As String = ""

    ''' <summary>
    ''' 電子申請システム実行クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private m_EtaxCmmInstance As DssEtaxCommunication = Nothing

#End Region

#Region "PublicProperty"

    ''' <summary>
    ''' 利用者識別番号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserIDNumber() As String
        Get
            Return m_UserIDNumber
        End Get
        Set(ByVal value As String)
            m_UserIDNumber = value
        End Set
    End Property

    ''' <summary>
    ''' パスワード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property

    ''' <summary>
    ''' 電子申請システムクラスインスタンス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EtaxCmmInstance() As DssEtaxCommunication
        Get
            ' Nothing until a caller assigns an instance.
            Return m_EtaxCmmInstance
        End Get
        Set(ByVal value As DssEtaxCommunication)
            m_EtaxCmmInstance = value
        End Set
    End Property


#End Region

End Class

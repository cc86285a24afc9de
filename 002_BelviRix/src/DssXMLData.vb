''' <summary>
''' Bundles a flag, a node list and an element for XML handling. Clear returns all three to the
''' defaults of a new instance.
''' </summary>
Public Class DssXMLData
#Region "PrivateParameter"
    ''' <summary>
    ''' XML処理に関するフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private m_XMLLoadSaveFlg As Boolean

    ''' <summary>
    ''' XML　NoteList
    ''' </summary>
    ''' <remarks></remarks>
    Private m_XMLNodeList As Xml.XmlNodeList

    ''' <summary>
    ''' XML　Element
    ''' </summary>
    ''' <remarks></remarks>
    Private m_XMLElement As Xml.XmlElement
#End Region

#Region "PublicProperty"

    ''' <summary>
    ''' XML処理に関するフラグ
    ''' </summary>
    ''' <value>現在の状態を表す</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property XML_LoadSaveFlg As Boolean
        Get
            Return m_XMLLoadSaveFlg
        End Get
        Set(ByVal value As Boolean)
            m_XMLLoadSaveFlg = value
        End Set
    End Property

    ''' <summary>
    ''' XML　NoteList
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property XML_NodeList As Xml.XmlNodeList
        Get
            Return m_XMLNodeList
        End Get
        Set(ByVal value As Xml.XmlNodeList)
            m_XMLNodeList = value
        End Set
    End Property

    ''' <summary>
    ''' XML　Element
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property XML_Element As Xml.XmlElement
        Get
            Return m_XMLElement
        End Get
        Set(ByVal value As Xml.XmlElement)
            m_XMLElement = value
        End Set
    End Property

#End Region

#Region "PublicMethod"
    ''' <summary>
    ''' クラスの内容をリセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Clear only drops the references held here; the nodes and element themselves are not
        ' changed.
        m_XMLLoadSaveFlg = False
        m_XMLNodeList = Nothing
        m_XMLElement = Nothing
    End Sub

#End Region

End Class

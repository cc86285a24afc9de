' Stand-in for the e-Tax communication component (CLCOMMUNICATIONLib): the types that
' DssEtaxCommunication uses. Not the component's own code.
Namespace CLCOMMUNICATIONLib

    Public Interface CLIHttpRequest
        Sub SetParameter(ByVal name As String, ByVal value As Object)
    End Interface

    Public Interface CLIHttpResponse
        Function GetValue(ByVal name As String, Optional ByVal index As Integer = 0) As String
    End Interface

    Public Class CLCHttpRequest
        Implements CLIHttpRequest
        Public Sub SetParameter(ByVal name As String, ByVal value As Object) Implements CLIHttpRequest.SetParameter
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class CLCHttpResponse
        Implements CLIHttpResponse
        Public Function GetValue(ByVal name As String, Optional ByVal index As Integer = 0) As String Implements CLIHttpResponse.GetValue
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class CLCHttpRequestSU00S010 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S020 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S030 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S040 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S050 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S070 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S080 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S090 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S100 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S140 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S150 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S160 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S180 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S190 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S200 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S210 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S240 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S250 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S280 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S290 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S760 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpRequestSU00S770 : Inherits CLCHttpRequest : End Class
    Public Class CLCHttpResponseSU00S010 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S020 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S030 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S040 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S050 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S070 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S080 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S090 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S100 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S140 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S150 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S160 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S180 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S190 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S200 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S210 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S240 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S250 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S260 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S270 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S280 : Inherits CLCHttpResponse : End Class
    Public Class CLCHttpResponseSU00S290 : Inherits CLCHttpResponse : End Class

    Public Class CLCCommunication
        Public Property AttestationUrl As String
        Public Function CreateRequest(ByVal requestId As String, ByVal reserved As Object) As Object
            Throw New NotImplementedException()
        End Function
        Public Function Send() As String
            Throw New NotImplementedException()
        End Function
        Public Function GetResponse() As Object
            Throw New NotImplementedException()
        End Function
        Public Sub DownloadFile(ByVal link As String, ByVal path As String, ByVal reserved As Object)
            Throw New NotImplementedException()
        End Sub
        Public Sub SaveResponseXml(ByVal path As String)
            Throw New NotImplementedException()
        End Sub
        Public Function MessageBoxAuthorityCheckWithICCard(ByVal cspName As String, ByVal reserved As Object) As String
            Throw New NotImplementedException()
        End Function
        Public Function MessageBoxAuthorityCheckWithCert(ByVal path As String, ByVal password As String, ByVal reserved As Object) As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class CLCCommunicationClass
        Inherits CLCCommunication
    End Class

End Namespace

''' <summary>
''' Base of DssEtaxSignerException and DssEtaxCommunicationException; constructors just forward to
''' Exception.
''' </summary>
Public Class DssException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

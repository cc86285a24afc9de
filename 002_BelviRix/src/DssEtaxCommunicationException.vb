''' <summary>
''' Adds no behaviour to DssException; both constructors pass message and inner exception straight
''' through.
''' </summary>
Public Class DssEtaxCommunicationException
    Inherits DssException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

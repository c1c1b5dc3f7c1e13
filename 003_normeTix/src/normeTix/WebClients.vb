' Two WebClient subclasses, each changing every request it creates. MyWebClient turns off
' automatic redirects, so the caller receives 3xx responses directly. NewWebClient applies a
' timeout in milliseconds, 60000 unless another is given.
Imports System.Net

Namespace normeTix
    Public Class MyWebClient
        Inherits WebClient

        Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
            ' The HttpWebRequest conversion holds for http and https addresses, whose requests are
            ' of that type.
            Dim httpRequest As HttpWebRequest = MyBase.GetWebRequest(address)
            httpRequest.AllowAutoRedirect = False
            Return httpRequest
        End Function
    End Class

    Public Class NewWebClient
        Inherits WebClient
        Public Property Timeout As Integer

        Public Sub New()
            Me.Timeout = 60000
        End Sub
        Public Sub New(ByVal timeout As Integer)
            Me.Timeout = timeout
        End Sub

        Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest
            Dim request As WebRequest = MyBase.GetWebRequest(address)
            request.Timeout = Me.Timeout
            Return request
        End Function
    End Class
End Namespace

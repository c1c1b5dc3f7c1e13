' Nests, in the main form class, a delegate type taking a URL string and an untyped request
' object.
Namespace normeTix
Partial Class frmMain
    Inherits System.Windows.Forms.Form


    Public Delegate Sub NewPageListener(url As String, request As Object)
End Class
End Namespace

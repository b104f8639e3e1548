Public Class frmDisplay
    Inherits Form
    Public Sub ShowText(ByVal sText As String)
        Throw New NotImplementedException("SKELETON")
    End Sub
End Class

Module mErrHandler
    Public Sub RaiseErr(ByVal sProcedure As String, ByVal sMessage As String)
        Throw New NotImplementedException("SKELETON")
    End Sub
End Module

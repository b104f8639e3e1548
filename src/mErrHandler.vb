Module mErrHandler
    ''' <summary>
    ''' Shows sMessage in a message box titled with sProcedure, then returns, so the caller goes on
    ''' to its own fallback (CrossProduct returns 0, OneWayANOVA exits).
    ''' </summary>
    Public Sub RaiseErr(ByVal sProcedure As String, ByVal sMessage As String)
        MsgBox(sMessage, MsgBoxStyle.Critical, sProcedure)
    End Sub
End Module

Module mWinAPI
    Public Sub CopyPaste()
        Throw New NotImplementedException("SKELETON")
    End Sub
End Module

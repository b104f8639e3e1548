Namespace My
    ''' <summary>
    ''' The start: My.Application opens frmPGT as the main form.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PGT.frmPGT
        End Sub
    End Class
End Namespace

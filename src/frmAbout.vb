''' <summary>
''' Help > About PGT: the program's name and version, e.g. "PGT" and "Version 1.0.0.0". OK closes
''' the box through its DialogResult.
''' </summary>
Public Class frmAbout
    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Read from the assembly, so the box always shows the build that is running.
        lblTitle.Text = My.Application.Info.ProductName
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString
    End Sub
End Class

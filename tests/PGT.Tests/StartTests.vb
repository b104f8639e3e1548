Imports GMap.NET.WindowsForms

Public Class StartTests
    <Fact>
    Public Sub LoadCreatesTheMapAndWritesPGTIni()
        ' Deleting PGT.ini and blanking both directories before the form loads means the file read
        ' below is the one loading wrote, with each blank directory expected to come back as the
        ' startup path.
        Dim sIni As String = Path.Combine(Application.StartupPath, "PGT.ini")
        File.Delete(sIni)
        mPGT.sOpenDir = ""
        mPGT.sSaveDir = ""
        Using f As New frmPGT
            f.Show()
            Assert.Single(f.Controls.OfType(Of GMapControl))
        End Using
        Dim Lines As String() = File.ReadAllLines(sIni)
        Assert.Equal("OpenDir=" & Application.StartupPath, Lines(0))
        Assert.Equal("SaveDir=" & Application.StartupPath, Lines(1))
        Assert.Equal({"NumRecentFile=4", "DragMouseButton=Right"}, Lines.Skip(2))
    End Sub
End Class

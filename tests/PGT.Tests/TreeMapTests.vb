Imports GMap.NET
Imports GMap.NET.WindowsForms

Public Class TreeMapTests
    Private Shared Function MapOf(f As frmPGT) As GMapControl
        Return f.Controls.OfType(Of GMapControl).Single()
    End Function

    Private Shared Function TempFile(sText As String) As String
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pgt")
        File.WriteAllText(sFile, sText)
        Return sFile
    End Function

    <Fact>
    Public Sub OpenOneFileDrawsMarkersAndTree()
        Dim sFile As String = TempFile("# a comment" & vbLf & "((A:1,B:1):1,C:2);" & vbLf & "A 10 20" & vbLf & "B,12,22" & vbLf & "C" & vbTab & "14" & vbTab & "24" & vbLf)
        Using f As New frmPGT, m As New Modal(Modal.Pick(sFile), Modal.Click("OK"))
            f.Show()
            f.mnuFileOpen.PerformClick()
            Dim map As GMapControl = MapOf(f)
            Assert.Equal(2, map.Overlays.Count)
            Assert.Equal({"A", "B", "C"}, map.Overlays(0).Markers.Select(Function(k) k.ToolTipText).OrderBy(Function(s) s))
            Assert.Equal(New PointLatLng(12, 22), map.Position)
            Assert.Contains(New PointLatLng(14, 24), map.Overlays(1).Routes(0).Points)
            Assert.Contains("drag map", m.Seen.Last())
        End Using
    End Sub
End Class

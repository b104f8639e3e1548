Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports GMap.NET.WindowsForms

Public Class HelpTests
    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub UserManualShowsEveryTopicAndFigure()
        Using f As New frmPGT
            f.Show()
            f.mnuHelpUserManual.PerformClick()
            Dim h As frmHelp = Application.OpenForms.OfType(Of frmHelp).Single()
            Try
                Dim topics As TreeNode() = AllNodes(h.TreeView1.Nodes).ToArray()
                Dim texts As New List(Of String), images As New List(Of Image)
                For Each n As TreeNode In topics
                    h.TreeView1.SelectedNode = n
                    Dim front As Control = If(n.Name.StartsWith("r2PGT"), h.PictureBox1, h.txtHelp)
                    Assert.Equal(0, h.Controls.GetChildIndex(front))
                    If front Is h.txtHelp Then texts.Add(h.txtHelp.Text) Else images.Add(h.PictureBox1.Image)
                Next
                ' Each topic opens its own file: 23 texts and 5 figures, all different.
                Assert.Equal(23, texts.Where(Function(s) s.Trim <> "").Distinct().Count())
                Assert.Equal(5, images.Where(Function(i) i IsNot Nothing).Distinct().Count())
            Finally
                h.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsNameAndVersionAndOKClosesIt()
        Using f As New frmPGT, m As New Modal(Modal.Click("OK"))
            f.Show()
            f.mnuHelpAbout.PerformClick()
            ' Seen lists the box's title, then its labels: version, then name.
            Assert.Equal("About PGT: Version " & GetType(frmPGT).Assembly.GetName().Version.ToString & " PGT", m.Seen.Single())
            Assert.DoesNotContain(Application.OpenForms.OfType(Of frmAbout), Function(a) a.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' After File > Print's preview has been closed (which leaves Mono's hidden forms open), the
    ''' capture, chosen from the opened menu, copies the main window without the menu.
    ''' </summary>
    <Fact>
    Public Sub ScreenCaptureCopiesTheWindowWithTheMap()
        ' The preview is closed once it has drawn its page.
        Dim ClosePreview As Action(Of Form) = Sub(d)
                                                  Modal.PumpUntil(Function() False, 1)
                                                  d.Close()
                                              End Sub
        Using f As New frmPGT With {.Size = New Size(400, 300)}, m As New Modal(ClosePreview)
            f.Show()
            Dim map As GMapControl = f.Controls.OfType(Of GMapControl).Single()
            f.mnuFilePrint.PerformClick()
            ' A user clicks only once the window is on the screen.
            Modal.PumpUntil(Function() False, 1)
            Clipboard.Clear()
            f.mnuGeophylogeny.ShowDropDown()
            Modal.PumpUntil(Function() False, 1)
            Dim menu As Rectangle = f.RectangleToClient(f.mnuGeophylogeny.DropDown.Bounds)
            f.mnuGeoScreenCapture.PerformClick()
            ' Mono's clipboard hands back no Bitmap, so the PNG copy is read.
            Dim img As New Bitmap(CType(Clipboard.GetData("PNG"), Stream))
            Assert.Single(m.Seen)
            Assert.Equal(f.ClientSize, img.Size)
            ' The map's middle, and the map where the menu was, show the map's background.
            Dim mid As Point = f.PointToClient(map.PointToScreen(New Point(map.Width \ 2, map.Height \ 2)))
            Assert.Equal(map.BackColor.ToArgb, img.GetPixel(mid.X, mid.Y).ToArgb)
            Assert.Equal(map.BackColor.ToArgb, img.GetPixel(menu.Left + 5, menu.Bottom - 5).ToArgb)
        End Using
    End Sub

    ''' <summary>
    ''' Runs Tools > Location to {Lat,Lng} for the place and returns the windows it showed.
    ''' </summary>
    Private Shared Function Locate(sPlace As String, ParamArray answers() As Action(Of Form)) As List(Of String)
        Using f As New frmPGT, m As New Modal({Modal.Type(sPlace)}.Concat(answers).ToArray())
            f.Show()
            f.mnuToolsLoc2LatLng.PerformClick()
            Assert.True(Modal.PumpUntil(Function() m.Seen.Count = answers.Length + 1))
            Return m.Seen
        End Using
    End Function

    <Fact>
    Public Sub LocationToLatLngShowsTheCoordinates()
        Dim s As String = Locate("Ottawa,Canada", Modal.Click("OK")).Last()
        Dim g As Match = Regex.Match(s, "^Output: \{Lat=(.+), Lng=(.+)\}$")
        Assert.True(g.Success, s)
        Assert.Equal(45.42, Val(g.Groups(1).Value), 2)
        Assert.Equal(-75.7, Val(g.Groups(2).Value), 2)
    End Sub

    <Fact>
    Public Sub LocationToLatLngShowsAnEmptyAnswerForAnUnknownPlaceOrAStoppedServer()
        Assert.Equal("Output: ", Locate("Atlantis,Nowhere", Modal.Click("OK")).Last())
        Dim sUrl As String = Environment.GetEnvironmentVariable("PGT_NOMINATIM_URL")
        Dim closed As New TcpListener(IPAddress.Loopback, 0)
        closed.Start()
        Environment.SetEnvironmentVariable("PGT_NOMINATIM_URL", "http://127.0.0.1:" & CType(closed.LocalEndpoint, IPEndPoint).Port)
        closed.Stop()
        Try
            Dim seen As List(Of String) = Locate("Ottawa,Canada", Modal.Click("OK"), Modal.Click("OK"))
            Assert.StartsWith(": Geocoding failed", seen(1))
            Assert.Equal("Output: ", seen(2))
        Finally
            Environment.SetEnvironmentVariable("PGT_NOMINATIM_URL", sUrl)
        End Try
    End Sub
End Class

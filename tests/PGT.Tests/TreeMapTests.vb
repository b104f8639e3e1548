Imports System.Reflection
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms

Public Class TreeMapTests
    ''' <summary>
    ''' Tree ((A,B),C): A, B and C at (10,20), (12,22), (14,24); the inner node (A,B) at (11,21).
    ''' </summary>
    Private Const Tree As String = "# a comment" & vbLf & "((A:1,B:1):1,C:2);" & vbLf & "A 10 20" & vbLf & "B,12,22" & vbLf & "C" & vbTab & "14" & vbTab & "24" & vbLf

    Private Shared Function MapOf(f As frmPGT) As GMapControl
        Return f.Controls.OfType(Of GMapControl).Single()
    End Function

    Friend Shared Function TempFile(sText As String, Optional sExt As String = ".pgt") As String
        ' The GUID in "N" form gives a unique name without hyphens; the file is left in place.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & sExt)
        File.WriteAllText(sFile, sText)
        Return sFile
    End Function

    ''' <summary>
    ''' A form with the tree above opened through File > Open.
    ''' </summary>
    Private Shared Function OpenTree() As frmPGT
        Dim f As New frmPGT
        f.Show()
        ' The Modal picks the new file and clicks OK on the message shown after drawing; it is
        ' disposed before the form returns, so callers open their own Modal.
        Using m As New Modal(Modal.Pick(TempFile(Tree)), Modal.Click("OK"))
            f.mnuFileOpen.PerformClick()
        End Using
        Return f
    End Function

    Private Shared Sub Raise(target As Control, sEvent As String, e As EventArgs)
        ' Calls the protected On<event> method through reflection, so key presses, scrolls and
        ' wheel turns reach the handlers without real input.
        target.GetType().GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    <Fact>
    Public Sub OpenOneFileDrawsMarkersAndTree()
        Using f As New frmPGT, m As New Modal(Modal.Pick(TempFile(Tree)), Modal.Click("OK"))
            f.Show()
            f.mnuFileOpen.PerformClick()
            Dim map As GMapControl = MapOf(f)
            ' Overlay 0 holds the tip markers, named by their tooltips, and overlay 1 the tree.
            Assert.Equal(2, map.Overlays.Count)
            Assert.Equal({"A", "B", "C"}, map.Overlays(0).Markers.Select(Function(k) k.ToolTipText).OrderBy(Function(s) s))
            ' 12, 22 is both B's place and the mean of the three tips.
            Assert.Equal(New PointLatLng(12, 22), map.Position)
            ' One polyline walks root, (A,B), A, (A,B), B, (A,B), root, C, root; a raise left by an
            ' earlier Raised geophylogeny only lifts the inner nodes.
            Dim Points As List(Of PointLatLng) = map.Overlays(1).Routes(0).Points
            ' Only the inner node's longitude, 21, is checked, since a raise moves latitude: the
            ' raised test lifts it from (11, 21) to (13, 21).
            Assert.Equal(10, Points.Count)
            Assert.Equal({New PointLatLng(10, 20), New PointLatLng(12, 22), New PointLatLng(14, 24)}, {Points(3), Points(5), Points(8)})
            Assert.Equal(21, Points(1).Lng)
            Assert.Contains("drag map", m.Seen.Last())
        End Using
    End Sub

    <Fact>
    Public Sub OpenRefusesRepeatedNamesAndCancelChangesNothing()
        ' Answers in order: pick the file that repeats A, OK on the error, Cancel on the second
        ' open dialog.
        Using f As New frmPGT, m As New Modal(Modal.Pick(TempFile("(A:1,A:1);" & vbCrLf & "A 1 2 3" & vbCrLf & "A 3 4 5")), Modal.Click("OK"), Modal.Click("Cancel"))
            f.Show()
            f.mnuFileOpen.PerformClick()
            Assert.Contains("must have unique names", m.Seen(1))
            Assert.Equal(0, MapOf(f).Overlays.Count)
            Dim sFile As String = f.sbFile.Text
            f.mnuFileOpen.PerformClick()
            ' Cancel must leave the status bar's file name as the refused open left it.
            Assert.Equal(sFile, f.sbFile.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RaisedGeophylogenyLiftsInnerNodes()
        ' Raised 2 runs first; the two typed answers go to the two custom raises, "x" first.
        Using f As frmPGT = OpenTree(), m As New Modal(Modal.Type("x"), Modal.Type("0.5"))
            f.mnuMapRaised2.PerformClick()
            Dim Points As List(Of PointLatLng) = MapOf(f).Overlays(1).Routes(0).Points
            ' The inner node is lifted by 2 and the root by 2 above the mean of it and C.
            Assert.Equal({New PointLatLng(15.5, 22.5), New PointLatLng(13, 21), New PointLatLng(13, 21), New PointLatLng(10, 20)}, Points.Take(4))
            ' "x" is no number, and the root stays at 15.5, the height Raised 2 gave it.
            f.mnuMapRaisedCustom.PerformClick()
            Assert.Equal(New PointLatLng(15.5, 22.5), MapOf(f).Overlays(1).Routes(0).Points(0))
            ' With 0.5 the inner node sits at 11.5 and the root at (11.5 + 14) / 2 + 0.5 = 13.25;
            ' its longitude (21 + 24) / 2 = 22.5 is unchanged.
            f.mnuMapRaisedCustom.PerformClick()
            Assert.Equal(New PointLatLng(13.25, 22.5), MapOf(f).Overlays(1).Routes(0).Points(0))
        End Using
    End Sub

    <Fact>
    Public Sub VerticalGeophylogenyAndBranchWidth()
        Using f As frmPGT = OpenTree(), m As New Modal(Modal.Type("-1"))
            f.mnuMapVertical10.PerformClick()
            Dim map As GMapControl = MapOf(f)
            ' The third overlay holds the vertical routes, drawn in blue.
            Assert.Equal(3, map.Overlays.Count)
            ' Tips rise by 10 × their branch length: A's top is 10 + 10, C's is 14 + 20.
            Dim Points As List(Of PointLatLng) = map.Overlays(1).Routes(0).Points
            Assert.Contains(New PointLatLng(20, 20), Points)
            Assert.Contains(New PointLatLng(34, 24), Points)
            Assert.All(map.Overlays(2).Routes, Sub(r) Assert.Equal(Color.Blue, r.Stroke.Color))
            f.BranchWidth3.PerformClick()
            Assert.Equal(3, map.Overlays(1).Routes(0).Stroke.Width)
            Assert.All(map.Overlays(2).Routes, Sub(r) Assert.Equal(3, r.Stroke.Width))
            ' The custom prompt is answered with -1; the redrawn tree keeps the branch width of 3.
            f.mnuMapVerticalCustom.PerformClick()
            Assert.Equal(3, map.Overlays(1).Routes(0).Stroke.Width)
        End Using
    End Sub

    <Fact>
    Public Sub MapProviderAndChecks()
        ' The first Google click is answered No and keeps the Bing hybrid provider, the second Yes
        ' and switches; OK answers the note shown on choosing satellite.
        Using f As New frmPGT, m As New Modal(Modal.Click("No"), Modal.Click("Yes"), Modal.Click("OK"))
            f.Show()
            Dim map As GMapControl = MapOf(f)
            f.mnuMapHybrid.PerformClick()
            Assert.Same(BingHybridMapProvider.Instance, map.MapProvider)
            f.mnuMapGoogle.PerformClick()
            Assert.Same(BingHybridMapProvider.Instance, map.MapProvider)
            f.mnuMapGoogle.PerformClick()
            Assert.Same(GMapProviders.GoogleTerrainMap, map.MapProvider)
            Assert.True(f.mnuMapGoogle.Checked AndAlso Not f.mnuMapBing.Checked)
            f.mnuMapSatellite.PerformClick()
            Assert.Contains("satellite", m.Seen.Last())
            Assert.True(f.mnuMapSatellite.Checked AndAlso Not f.mnuMapHybrid.Checked)
            f.mnuMapBing.PerformClick()
            Assert.Same(BingSatelliteMapProvider.Instance, map.MapProvider)
            f.mnuMapRegular.PerformClick()
            Assert.Same(GMapProviders.BingMap, map.MapProvider)
        End Using
    End Sub

    <Fact>
    Public Sub BearingKeysTrackBarAndWheel()
        Using f As New frmPGT, m As New Modal(Modal.Type("7"))
            f.Show()
            Dim map As GMapControl = MapOf(f)
            f.mnuMapBearing20.PerformClick()
            Assert.Equal(20, map.Bearing)
            f.mnuMapBearingCustom.PerformClick()
            Raise(map, "KeyPress", New KeyPressEventArgs("<"c))
            Assert.Equal(6, map.Bearing)
            ' The track bar runs ten steps per zoom level: 80 gives zoom 8, and one wheel notch of
            ' 120 raises zoom to 9 and the bar to 90.
            f.TrackBar1.Value = 80
            Raise(f.TrackBar1, "Scroll", EventArgs.Empty)
            Assert.Equal(8, map.Zoom)
            Raise(map, "MouseWheel", New MouseEventArgs(MouseButtons.None, 0, 10, 10, 120))
            Assert.Equal(9, map.Zoom)
            Assert.Equal(90, f.TrackBar1.Value)
            ' The wheel stops at MaxZoom 20, which the track bar reaches.
            Raise(map, "MouseWheel", New MouseEventArgs(MouseButtons.None, 0, 10, 10, 120 * 12))
            ' From 9, twelve notches would reach 21; the bar reads 200 for the capped zoom 20.
            Assert.Equal(200, f.TrackBar1.Value)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheMapAsPng()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Using f As frmPGT = OpenTree(), m As New Modal(Modal.Pick(sFile))
            f.mnuFileSave.PerformClick()
            Using bmp As New Bitmap(sFile)
                ' The saved image has the map control's size, not the window's.
                Assert.Equal(MapOf(f).Size, bmp.Size)
                ' The tree is drawn in red.
                Assert.Contains(Enumerable.Range(0, bmp.Width).SelectMany(Function(x) Enumerable.Range(0, bmp.Height).Select(Function(y) bmp.GetPixel(x, y))), Function(c) c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60)
            End Using
        End Using
        ' Mono's file dialogs make thumbnails of the images in the folder they show, and can hang
        ' as they close while doing so, so no image is left in the temp folder for later runs.
        File.Delete(sFile)
    End Sub

    ''' <summary>
    ''' The preview draws the map page; the document is then printed as the preview's Print button
    ''' prints it, which Mono leaves undone. CUPS-PDF writes the page to ~/PDF.
    ''' </summary>
    <Fact>
    Public Sub PrintPreviewsAndPrintsThePage()
        Dim sPdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Set a second early so a PDF stamped within the same second still counts as new.
        Dim Started As Date = Date.Now.AddSeconds(-1)
        Dim nPages As Integer
        ' The preview is closed once a page has been drawn, or after 10 seconds.
        Using f As frmPGT = OpenTree(), m As New Modal(Sub(d)
                                                           Modal.PumpUntil(Function() nPages > 0, 10)
                                                           d.Close()
                                                       End Sub)
            AddHandler f.PrintDocument1.PrintPage, Sub(s, e) nPages += 1
            f.mnuFilePrint.PerformClick()
            Assert.Equal(1, nPages)
            Assert.Same(f.PrintDocument1, f.PrintPreviewDialog1.Document)
            ' StandardPrintController prints without a status window, so no further modal window
            ' opens.
            f.PrintDocument1.PrintController = New Printing.StandardPrintController
            f.PrintDocument1.Print()
        End Using
        ' CUPS-PDF writes the file after the job is handed over, so the folder is polled for up to
        ' 30 seconds.
        Assert.True(Modal.PumpUntil(Function() Directory.Exists(sPdfDir) AndAlso Directory.GetFiles(sPdfDir, "*.pdf").Any(Function(p) File.GetLastWriteTime(p) > Started), 30))
    End Sub

    <Fact>
    Public Sub OptionsSetTheDragButtonAndRewritePGTIni()
        Dim sDir As String = Path.GetTempPath()
        ' The dialog gets the temp folder for both directories and the left button, then is
        ' confirmed with OK.
        Using f As New frmPGT, m As New Modal(Modal.Fill(Of dlgOption)(Sub(d)
                                                                          d.txtInDir.Text = sDir
                                                                          d.txtOutDir.Text = sDir
                                                                          d.rbLeftMouseButton.Checked = True
                                                                          d.OK_Button.PerformClick()
                                                                      End Sub))
            f.Show()
            f.mnuToolsOptions.PerformClick()
            Assert.Equal(MouseButtons.Left, MapOf(f).DragButton)
            Assert.Contains("DragMouseButton=Left", File.ReadAllText(Path.Combine(Application.StartupPath, "PGT.ini")))
            Assert.Equal(sDir, mPGT.sOpenDir)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Using f As New frmPGT
            f.Show()
            f.mnuFileExit.PerformClick()
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CustomMarkersFollowBuiltInOnes()
        ' As at start, before any plot: neither marker table is filled.
        Dim Fields As Func(Of String, FieldInfo) = Function(s) GetType(mPlotTree).GetField(s, BindingFlags.NonPublic Or BindingFlags.Static)
        ' The marker tables are static, so entries and the flag left by earlier plotting are reset
        ' through reflection.
        Array.Clear(DirectCast(Fields("mMapMarker").GetValue(Nothing), String()), 0, 260)
        Fields("mMarkerInitialized").SetValue(Nothing, False)
        Dim Pts As New List(Of PointLatLng) From {New PointLatLng(1, 2), New PointLatLng(3, 4)}
        Using map As New GMapControl, Bar As New ProgressBar
            ' Both points are plotted with markers 0 and 27, once with False and once with True;
            ' overlay 1 must end with just the two markers.
            mPlotTree.PlotPoints(Pts, map, {0, 27}, Bar, False)
            mPlotTree.PlotPoints(Pts, map, {0, 27}, Bar, True)
            Assert.Equal(2, map.Overlays(1).Markers.Count)
        End Using
    End Sub
End Class

Imports System.Globalization
Imports System.Text.RegularExpressions
Imports GMap.NET
Imports GMap.NET.WindowsForms

Public Class AreaTests
    ' (Lat, Lng): a 1°×1° square on the equator and its centre, hull area 12,364 km²; a square
    ' turned 45° and its centre, hull 24,726 km², half of its 2°×2° Lat/Lng box.
    Private Shared ReadOnly Square As PointLatLng() = {New PointLatLng(0, 0), New PointLatLng(0, 1), New PointLatLng(1, 1), New PointLatLng(1, 0), New PointLatLng(0.5, 0.5)}
    Private Shared ReadOnly Diamond As PointLatLng() = {New PointLatLng(0, 1), New PointLatLng(1, 2), New PointLatLng(2, 1), New PointLatLng(1, 0), New PointLatLng(1, 1)}

    ''' <summary>
    ''' Rows "taxon,lat,lng,group", taxa named T{group}_{index}.
    ''' </summary>
    Private Shared Function Rows(Points As IEnumerable(Of PointLatLng), Group As Integer) As IEnumerable(Of String)
        Return Points.Select(Function(p, i) String.Format(CultureInfo.InvariantCulture, "T{0}_{1},{2},{3},{0}", Group, i, p.Lat, p.Lng))
    End Function

    Private Shared Function TempFile(sRows As IEnumerable(Of String)) As String
        Dim sFile As String = Path.GetTempFileName()
        File.WriteAllLines(sFile, sRows)
        Return sFile
    End Function

    ''' <summary>
    ''' Fills dlgDistributionArea: comma-separated (or tab), without header unless bHeader, per
    ''' group or, with sN, subsampled; Method 0 hull, 1 rectangle, 2 asymptotic.
    ''' </summary>
    Private Shared Function Answer(sIn As String, sOut As String, Optional sN As String = "", Optional Method As Integer = 0, Optional bTab As Boolean = False, Optional bHeader As Boolean = False) As Action(Of Form)
        Return Modal.Fill(Of dlgDistributionArea)(
            Sub(d)
                d.txtInFile.Text = sIn
                d.txtOutFile.Text = sOut
                d.chkHasHeader.Checked = bHeader
                If bTab Then d.rbTabSeparated.Checked = True Else d.rbCommaSeparated.Checked = True
                If sN = "" Then d.rbMultiTaxonOneFile.Checked = True Else d.rbOneTaxonSubsample.Checked = True
                d.txtSubsampleN.Text = sN
                Dim rbMethod As RadioButton() = {d.rbConvexHull, d.rbMinBoundRec, d.rbAsymptoticArea}
                rbMethod(Method).Checked = True
                d.OK_Button.PerformClick()
            End Sub)
    End Function

    ''' <summary>
    ''' The text frmDisplay shows, which must match the output file; the window is closed.
    ''' </summary>
    Private Shared Function Report(sOut As String) As String
        Dim d As frmDisplay = Application.OpenForms.OfType(Of frmDisplay).Single()
        Dim sText As String = d.txtDisplay.Text
        d.Close()
        Assert.Equal(File.ReadAllText(sOut), sText)
        Return sText
    End Function

    Private Shared Function Km(a As PointLatLng, b As PointLatLng) As Double
        Return 2 * 6371 * Math.Asin(Math.Sqrt(Math.Sin((b.Lat - a.Lat) * Math.PI / 360) ^ 2 + Math.Cos(a.Lat * Math.PI / 180) * Math.Cos(b.Lat * Math.PI / 180) * Math.Sin((b.Lng - a.Lng) * Math.PI / 360) ^ 2))
    End Function

    <Fact>
    Public Sub AreaPerGroupReportsAndDrawsHulls()
        Dim sIn As String = TempFile(Rows(Square, 1).Concat(Rows(Diamond, 2)))
        Using f As New frmPGT, m As New Modal(Answer(sIn, sIn & ".out"))
            f.Show()
            f.FileOpenArea.PerformClick()
            Dim sText As String = Report(sIn & ".out")
            Assert.Matches("T1_0 +T1_4 +5 +12363\.9978", sText)
            Assert.Matches("T2_0 +T2_4 +5 +24726\.1118", sText)
            ' Each group's hull is drawn, the last one's too: its 4 corners, without the centre.
            Dim Hulls = f.Controls.OfType(Of GMapControl).Single().Overlays.Where(Function(o) o.Id = "polygons").Select(Function(o) o.Polygons.Single())
            Assert.Equal({Square, Diamond}.Select(Function(g) g.Take(4).OrderBy(Function(p) p.Lat * 10 + p.Lng)), Hulls.Select(Function(h) h.Points.OrderBy(Function(p) p.Lat * 10 + p.Lng)))
        End Using
    End Sub

    <Fact>
    Public Sub AreaOfSubsamplesReportsMeanAndSD()
        ' The square's corners and 36 points inside: 40 points.
        Dim Grid = Square.Take(4).Concat(From i In Enumerable.Range(1, 6) From j In Enumerable.Range(1, 6) Select New PointLatLng(i / 7, j / 7))
        Dim sIn As String = TempFile(Rows(Grid, 1))
        Using f As New frmPGT, m As New Modal(Answer(sIn, sIn & ".out", "12, 13, 40"))
            f.Show()
            f.FileOpenArea.PerformClick()
            Dim sText As String = Report(sIn & ".out")
            Assert.Contains("The input has 40 geographic points", sText)
            ' All 40 points give the whole square every time; 12 of them give less.
            Assert.Matches("(?m)^ +40 +12363\.9978 +0\.0000", sText)
            Assert.InRange(Double.Parse(Regex.Match(sText, "(?m)^ +12 +(\S+)").Groups(1).Value, CultureInfo.InvariantCulture), 1000, 12363)
        End Using
    End Sub

    <Fact>
    Public Sub NearestNeighbourPerGroupReportsKm()
        ' Lat 0, 1, 2 and 0, 2, 4: every neighbour 1° (111.19 km) or 2° (222.39 km) away.
        Dim sIn As String = TempFile(Rows({0, 1, 2}.Select(Function(x) New PointLatLng(x, 0)), 1).Concat(Rows({0, 2, 4}.Select(Function(x) New PointLatLng(x, 100)), 2)))
        Using f As New frmPGT, m As New Modal(Answer(sIn, sIn & ".out"))
            f.Show()
            f.mnuFileOpenNBD.PerformClick()
            Dim sText As String = Report(sIn & ".out")
            Assert.Matches("T1_0 +T1_2 +3 +111\.1949 +0\.0000", sText)
            Assert.Matches("T2_0 +T2_2 +3 +222\.3899 +0\.0000", sText)
        End Using
    End Sub

    <Fact>
    Public Sub HullAndRectangleAreasAreSphericalPolygons()
        Dim Pts As List(Of PointLatLng) = Square.ToList
        Assert.Equal(12364.0, mSpatialEcol.ConvexHullArea(Pts), 1)
        Assert.Equal(Square.Take(4).OrderBy(Function(p) p.Lat * 10 + p.Lng), Pts.OrderBy(Function(p) p.Lat * 10 + p.Lng))
        ' An octant (three right angles) is an eighth of the sphere, not its flat Lat/Lng triangle.
        Assert.Equal(4 * Math.PI * 6371 ^ 2 / 8, mSpatialEcol.ConvexHullArea({New PointLatLng(0, 0), New PointLatLng(0, 90), New PointLatLng(90, 0)}.ToList), 3)
        Assert.Equal(0, mSpatialEcol.ConvexHullArea({New PointLatLng(0, 0), New PointLatLng(1, 1), New PointLatLng(3, 3)}.ToList))
        ' The turned square's smallest rectangle is itself, not its Lat/Lng box; its corners are left.
        Pts = Diamond.ToList
        Assert.Equal(24726.1, mSpatialEcol.MinimumBoundingRectangleArea(Pts), 1)
        Assert.Equal(4, Pts.Count)
        Assert.All(Diamond.Take(4), Sub(c) Assert.Contains(Pts, Function(p) Math.Abs(p.Lat - c.Lat) + Math.Abs(p.Lng - c.Lng) < 0.000000001))
        Assert.Equal(12364.0, mSpatialEcol.MinimumBoundingRectangleArea(Square.ToList), 1)
    End Sub

    <Fact>
    Public Sub NearestNeighbourDistancesAreGreatCircleKm()
        ' 111.19, 111.19 and 222.39 km.
        Dim r As Double() = mSpatialEcol.NearestNeighborDistancesKDTree({New PointLatLng(0, 0), New PointLatLng(1, 0), New PointLatLng(3, 0)}.ToList)
        Assert.Equal({148.2599, 64.1984}, r.Select(Function(x) Math.Round(x, 4)))
        ' Across the 180° meridian 179.5 and -179.5 are 1° apart (178 and -178 are 1.5° from them),
        ' and duplicates are 0 km apart.
        Assert.Equal(1.25 * 111.19492664, mSpatialEcol.NearestNeighborDistancesKDTree({178, 179.5, -179.5, -178}.Select(Function(x) New PointLatLng(0, x)).ToList)(0), 6)
        Assert.Equal(Km(New PointLatLng(5, 5), New PointLatLng(9, 9)) / 3, mSpatialEcol.NearestNeighborDistancesKDTree({New PointLatLng(5, 5), New PointLatLng(5, 5), New PointLatLng(9, 9)}.ToList)(0), 9)
        ' The tree finds the neighbours a search of all pairs finds.
        Dim Rnd As New Random(1)
        Dim P As List(Of PointLatLng) = Enumerable.Range(0, 300).Select(Function(k) New PointLatLng(Rnd.NextDouble() * 60 - 30, Rnd.NextDouble() * 60 - 30)).ToList
        Dim Mean As Double = P.Select(Function(a, i) P.Where(Function(b, j) j <> i).Min(Function(b) Km(a, b))).Average()
        Assert.Equal(Mean, mSpatialEcol.NearestNeighborDistancesKDTree(P)(0), 9)
        ' Subsamples of all points each give that mean; the bar's range is put back.
        Using Bar As New ProgressBar With {.Maximum = 7}
            r = mSpatialEcol.SubsampledNND(P, 300, 3, Bar)
            Assert.Equal(Mean, r(0), 9)
            Assert.Equal(0, r(1), 9)
            Assert.Equal(7, Bar.Maximum)
        End Using
    End Sub

    <Fact>
    Public Sub DialogRefusesBadInputAndOffersTheSeparator()
        Dim sIn As String = TempFile(Rows(Square, 1))
        ' A header row, and a blank line amid the rows.
        Dim Lines As List(Of String) = Rows(Square, 1).ToList()
        Lines.Insert(2, "")
        Lines.Insert(0, "taxon,lat,lng,group")
        Dim sHdr As String = TempFile(Lines)
        ' The dialog stays open after each refusal, so one showing takes every answer.
        Using f As New frmPGT, m As New Modal(Answer(sIn & ".none", sIn & ".out"), Modal.Click("OK"),
                                              Answer(sIn, sIn & ".out", "3, 4, 6"), Modal.Click("OK"),
                                              Answer(sHdr, sIn & ".out"), Modal.Click("OK"),
                                              Answer(sHdr, sIn & ".out", bTab:=True, bHeader:=True), Modal.Click("Yes"))
            f.Show()
            f.FileOpenArea.PerformClick()
            Assert.Matches("T1_0 +T1_4 +5 +12363\.9978", Report(sIn & ".out"))
            Assert.Contains(".none does not exist", m.Seen(1))
            Assert.Contains("has 5 points, but the 3rd number > 5", m.Seen(3))
            Assert.Contains("Row 1 of your input file cannot be read", m.Seen(5))
            Assert.Contains("chosen tab as the field separator. Is it likely that the fields are separated by comma?", m.Seen(7))
            Assert.Equal(8, m.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AsymptoticAreaFitsGroupsOf50()
        ' 50 points spread over the square: hulls of 10 to 50 of them grow towards its area.
        Dim Rnd As New Random(2)
        Dim sIn As String = TempFile(Rows(Enumerable.Range(0, 50).Select(Function(k) New PointLatLng(Rnd.NextDouble(), Rnd.NextDouble())), 1))
        Using f As New frmPGT, m As New Modal(Answer(sIn, sIn & ".out", Method:=2))
            f.Show()
            f.FileOpenArea.PerformClick()
            Dim Row As Match = Regex.Match(Report(sIn & ".out"), "T1_0 +T1_49 +50 +(\S+) +(\S+)")
            Assert.InRange(Double.Parse(Row.Groups(1).Value, CultureInfo.InvariantCulture), 9000, 17000)
            Assert.InRange(Double.Parse(Row.Groups(2).Value, CultureInfo.InvariantCulture), 0.0001, 3000)
        End Using
    End Sub
End Class

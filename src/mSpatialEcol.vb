Imports GMap.NET
Imports MathNet.Numerics.Statistics

''' <summary>
''' Distribution area and nearest-neighbour distances of geographic points on a sphere of radius
''' 6371 km. Hulls and rectangles are found in the plane of (Lng, Lat) degrees; their areas are
''' measured as spherical polygons whose corners are joined by great circles.
''' </summary>
Module mSpatialEcol
    Private Const EarthRadiusKm As Double = 6371
    Private ReadOnly Rnd As New Random

    ''' <summary>
    ''' The area in km² of the convex hull of the points. Points is left holding the hull's corners
    ''' in turn, so that mPlotTree.PlotPolygon, called next with the same list, draws the hull.
    ''' Example: the corners of a 1°×1° square on the equator and its centre give about 12,364 km²,
    ''' and the centre is dropped from Points. Points on one line give 0.
    ''' </summary>
    Public Function ConvexHullArea(ByVal Points As List(Of PointLatLng)) As Double
        Dim Hull As List(Of PointLatLng) = ConvexHull(Points)
        Points.Clear()
        Points.AddRange(Hull)
        Return SphericalPolygonArea(Hull)
    End Function

    ''' <summary>
    ''' The area in km² of the smallest-area rectangle round the points in the (Lng, Lat) plane,
    ''' measured as the spherical polygon of its 4 corners. Such a rectangle has a side on an edge
    ''' of the convex hull, so the hull is turned along each edge in turn and the smallest box kept.
    ''' Points is left holding the 4 corners, so that mPlotTree.PlotPolygon draws the rectangle.
    ''' Example: the square with corners (0, 1), (1, 2), (2, 1), (1, 0) (Lat, Lng) is its own
    ''' smallest rectangle, about 24,726 km², half of its 2°×2° Lat/Lng box.
    ''' </summary>
    Public Function MinimumBoundingRectangleArea(ByVal Points As List(Of PointLatLng)) As Double
        Dim Hull As List(Of PointLatLng) = ConvexHull(Points)
        Dim Best() As PointLatLng = Nothing, BestArea As Double = Double.MaxValue
        For i As Integer = 0 To Hull.Count - 1
            Dim A As PointLatLng = Hull(i), B As PointLatLng = Hull((i + 1) Mod Hull.Count)
            Dim Angle As Double = Math.Atan2(B.Lat - A.Lat, B.Lng - A.Lng)
            Dim c As Double = Math.Cos(Angle), s As Double = Math.Sin(Angle)
            ' u runs along the edge, v across it.
            Dim u() As Double = Hull.Select(Function(p) p.Lng * c + p.Lat * s).ToArray
            Dim v() As Double = Hull.Select(Function(p) p.Lat * c - p.Lng * s).ToArray
            Dim Area As Double = (u.Max - u.Min) * (v.Max - v.Min)
            If Area < BestArea Then
                BestArea = Area
                Best = {Corner(u.Min, v.Min, c, s), Corner(u.Max, v.Min, c, s), Corner(u.Max, v.Max, c, s), Corner(u.Min, v.Max, c, s)}
            End If
        Next
        Points.Clear()
        Points.AddRange(Best)
        Return SphericalPolygonArea(Points)
    End Function

    ''' <summary>
    ''' {mean, standard deviation} of the convex hull area over NumSubSamples random subsamples of
    ''' N points each (drawn without replacement). Points is not changed.
    ''' </summary>
    Public Function SubsampledConvexHullArea(ByVal Points As List(Of PointLatLng), ByVal N As Integer, ByVal NumSubSamples As Integer) As Double()
        Return MeanSD(Enumerable.Range(0, NumSubSamples).Select(Function(k) ConvexHullArea(Subsample(Points, N))))
    End Function

    ''' <summary>
    ''' {mean, standard deviation} of each point's great-circle (Haversine) distance in km to its
    ''' nearest neighbour. The neighbours are found with a k-d tree over the points' unit vectors
    ''' in 3D: the straight (chord) distance grows with the great-circle distance, so the nearest by
    ''' chord is the nearest on the sphere, also across the 180° meridian. Example: (0, 0), (1, 0),
    ''' (3, 0) (Lat, Lng) give 111.19, 111.19 and 222.39 km.
    ''' </summary>
    Public Function NearestNeighborDistancesKDTree(ByVal Points As List(Of PointLatLng)) As Double()
        Dim XYZ()() As Double = Points.Select(Function(p) New Double() {Math.Cos(Rad(p.Lat)) * Math.Cos(Rad(p.Lng)), Math.Cos(Rad(p.Lat)) * Math.Sin(Rad(p.Lng)), Math.Sin(Rad(p.Lat))}).ToArray
        Dim Tree() As Integer = Enumerable.Range(0, Points.Count).ToArray
        KDBuild(XYZ, Tree, 0, Tree.Length - 1, 0)
        Dim Dist(Points.Count - 1) As Double
        For i As Integer = 0 To Points.Count - 1
            Dim Best As Integer = -1, BestD2 As Double = Double.MaxValue
            KDNearest(XYZ, Tree, 0, Tree.Length - 1, 0, i, Best, BestD2)
            Dist(i) = Haversine(Points(i), Points(Best))
        Next
        Return MeanSD(Dist)
    End Function

    ''' <summary>
    ''' {mean, standard deviation} of the mean nearest-neighbour distance over NumSubSamples random
    ''' subsamples of N points each. ProgressBar steps through the subsamples; its Maximum is put
    ''' back afterwards, as the caller steps it through the N's.
    ''' </summary>
    Public Function SubsampledNND(ByVal Points As List(Of PointLatLng), ByVal N As Integer, ByVal NumSubSamples As Integer, ByVal ProgressBar As ProgressBar) As Double()
        Dim Means(NumSubSamples - 1) As Double, OldMaximum As Integer = ProgressBar.Maximum
        ProgressBar.Maximum = NumSubSamples - 1
        For k As Integer = 0 To NumSubSamples - 1
            Means(k) = NearestNeighborDistancesKDTree(Subsample(Points, N))(0)
            ProgressBar.Value = k
        Next
        ProgressBar.Value = 0
        ProgressBar.Maximum = OldMaximum
        Return MeanSD(Means)
    End Function

    ''' <summary>
    ''' Corners of the convex hull in the (Lng, Lat) plane, counter-clockwise, by Andrew's monotone
    ''' chain. Points inside or on an edge are left out, so points on one line give 2 corners.
    ''' </summary>
    Private Function ConvexHull(ByVal Points As List(Of PointLatLng)) As List(Of PointLatLng)
        Dim P As List(Of PointLatLng) = Points.OrderBy(Function(q) q.Lng).ThenBy(Function(q) q.Lat).ToList
        If P.Count < 3 Then Return P
        Dim Hull As New List(Of PointLatLng)
        ' The lower chain left to right, then the upper chain right to left. Each chain's last
        ' point is the other chain's first, so it is dropped once the chain is done.
        For Pass As Integer = 0 To 1
            Dim Start As Integer = Hull.Count
            For Each q As PointLatLng In P
                While Hull.Count >= Start + 2 AndAlso Cross(Hull(Hull.Count - 2), Hull(Hull.Count - 1), q) <= 0
                    Hull.RemoveAt(Hull.Count - 1)
                End While
                Hull.Add(q)
            Next
            Hull.RemoveAt(Hull.Count - 1)
            P.Reverse()
        Next
        Return Hull
    End Function

    ''' <summary>
    ''' Above 0 when O, A, B turn counter-clockwise in the (Lng, Lat) plane, 0 when on one line.
    ''' </summary>
    Private Function Cross(ByVal O As PointLatLng, ByVal A As PointLatLng, ByVal B As PointLatLng) As Double
        Return (A.Lng - O.Lng) * (B.Lat - O.Lat) - (A.Lat - O.Lat) * (B.Lng - O.Lng)
    End Function

    ''' <summary>
    ''' The (Lat, Lng) point of (u, v) in the plane turned by the angle whose cosine is c and sine s.
    ''' </summary>
    Private Function Corner(ByVal u As Double, ByVal v As Double, ByVal c As Double, ByVal s As Double) As PointLatLng
        Return New PointLatLng(u * s + v * c, u * c - v * s)
    End Function

    ''' <summary>
    ''' Area in km² of the polygon whose corners are joined by great circles. Each edge adds the
    ''' signed spherical excess E of the triangle it makes with the North Pole:
    ''' tan(E/2) = tan(dLng/2)(t1 + t2)/(1 + t1 t2), with t = tan(Lat/2). A 1°×1° square on the
    ''' equator gives 12,364.0 km²; fewer than 3 corners give 0.
    ''' </summary>
    Private Function SphericalPolygonArea(ByVal Corners As List(Of PointLatLng)) As Double
        Dim Excess As Double = 0
        If Corners.Count < 3 Then Return 0
        For i As Integer = 0 To Corners.Count - 1
            Dim A As PointLatLng = Corners(i), B As PointLatLng = Corners((i + 1) Mod Corners.Count)
            Dim t1 As Double = Math.Tan(Rad(A.Lat) / 2), t2 As Double = Math.Tan(Rad(B.Lat) / 2)
            Excess += 2 * Math.Atan(Math.Tan(Rad(B.Lng - A.Lng) / 2) * (t1 + t2) / (1 + t1 * t2))
        Next
        Return Math.Abs(Excess) * EarthRadiusKm * EarthRadiusKm
    End Function

    ''' <summary>
    ''' Great-circle distance in km by the Haversine formula: 1° of latitude gives 111.19 km.
    ''' </summary>
    Private Function Haversine(ByVal A As PointLatLng, ByVal B As PointLatLng) As Double
        Dim h As Double = Math.Sin(Rad(B.Lat - A.Lat) / 2) ^ 2 + Math.Cos(Rad(A.Lat)) * Math.Cos(Rad(B.Lat)) * Math.Sin(Rad(B.Lng - A.Lng) / 2) ^ 2
        Return 2 * EarthRadiusKm * Math.Asin(Math.Sqrt(h))
    End Function

    ''' <summary>
    ''' Makes Tree(Lo..Hi) an implicit k-d tree: the middle item splits its range on axis Depth Mod 3,
    ''' the items before it are not above it on that axis and the items after it not below.
    ''' </summary>
    Private Sub KDBuild(ByVal XYZ()() As Double, ByVal Tree() As Integer, ByVal Lo As Integer, ByVal Hi As Integer, ByVal Depth As Integer)
        If Hi <= Lo Then Exit Sub
        Dim Axis As Integer = Depth Mod 3
        Array.Sort(Tree, Lo, Hi - Lo + 1, Comparer(Of Integer).Create(Function(a, b) XYZ(a)(Axis).CompareTo(XYZ(b)(Axis))))
        Dim Mid As Integer = (Lo + Hi) \ 2
        KDBuild(XYZ, Tree, Lo, Mid - 1, Depth + 1)
        KDBuild(XYZ, Tree, Mid + 1, Hi, Depth + 1)
    End Sub

    ''' <summary>
    ''' Searches Tree(Lo..Hi) for the point nearest to point Q other than Q itself, keeping the best
    ''' so far in Best and its squared distance in BestD2. The far side of a split is searched only
    ''' when the splitting plane is nearer than the best so far.
    ''' </summary>
    Private Sub KDNearest(ByVal XYZ()() As Double, ByVal Tree() As Integer, ByVal Lo As Integer, ByVal Hi As Integer, ByVal Depth As Integer,
                          ByVal Q As Integer, ByRef Best As Integer, ByRef BestD2 As Double)
        If Hi < Lo Then Exit Sub
        Dim Mid As Integer = (Lo + Hi) \ 2, M As Integer = Tree(Mid), Axis As Integer = Depth Mod 3
        If M <> Q Then
            Dim D2 As Double = (XYZ(Q)(0) - XYZ(M)(0)) ^ 2 + (XYZ(Q)(1) - XYZ(M)(1)) ^ 2 + (XYZ(Q)(2) - XYZ(M)(2)) ^ 2
            If D2 < BestD2 Then
                BestD2 = D2
                Best = M
            End If
        End If
        Dim Diff As Double = XYZ(Q)(Axis) - XYZ(M)(Axis)
        If Diff < 0 Then
            KDNearest(XYZ, Tree, Lo, Mid - 1, Depth + 1, Q, Best, BestD2)
            If Diff * Diff < BestD2 Then KDNearest(XYZ, Tree, Mid + 1, Hi, Depth + 1, Q, Best, BestD2)
        Else
            KDNearest(XYZ, Tree, Mid + 1, Hi, Depth + 1, Q, Best, BestD2)
            If Diff * Diff < BestD2 Then KDNearest(XYZ, Tree, Lo, Mid - 1, Depth + 1, Q, Best, BestD2)
        End If
    End Sub

    Private Function Subsample(ByVal Points As List(Of PointLatLng), ByVal N As Integer) As List(Of PointLatLng)
        Return Points.OrderBy(Function(p) Rnd.Next()).Take(N).ToList
    End Function

    ''' <summary>
    ''' {mean, sample standard deviation} by MathNet.
    ''' </summary>
    Private Function MeanSD(ByVal Values As IEnumerable(Of Double)) As Double()
        Dim r = Statistics.MeanStandardDeviation(Values)
        Return {r.Item1, r.Item2}
    End Function

    Private Function Rad(ByVal Deg As Double) As Double
        Return Deg * Math.PI / 180
    End Function
End Module

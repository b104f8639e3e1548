' Stand-in for GMap.NET (namespace GMap.NET.WindowsForms): a map control with no tiles. It draws
' the overlays on a plain background by Web Mercator, pans, zooms, turns and shows tooltips.
Imports System.Drawing.Drawing2D
Imports GMap.NET
Imports GMap.NET.MapProviders

Namespace GMap.NET.WindowsForms

    Public Class GMapControl
        Inherits UserControl

        Public Event OnMarkerEnter(item As GMapMarker)

        Private mProvider As GMapProvider = GMapProviders.BingMap
        Private mZoom As Double = 1
        Private mPosition As PointLatLng
        Private mBearing As Single
        Private mShowCenter As Boolean = True
        Private mDragStart As Point?
        Private mHoverMarker As GMapMarker
        Private ReadOnly mToolTip As New ToolTip

        Public ReadOnly Property Overlays As GMapOverlayCollection
        Public Property MinZoom As Integer = 1
        Public Property MaxZoom As Integer = 20
        Public Property CanDragMap As Boolean = True
        Public Property DragButton As MouseButtons = MouseButtons.Right

        Public Sub New()
            Overlays = New GMapOverlayCollection(Me)
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
            ResizeRedraw = True
            BackColor = Color.FromArgb(232, 236, 226)
        End Sub

        Public Property MapProvider As GMapProvider
            Get
                Return mProvider
            End Get
            Set(value As GMapProvider)
                ' Only repaints, since no tiles are drawn here; GMap.NET also loads the new
                ' provider's tiles.
                mProvider = value
                Invalidate()
            End Set
        End Property

        Public Property Zoom As Double
            Get
                Return mZoom
            End Get
            Set(value As Double)
                ' Stores any value as given, unlike GMap.NET, whose setter keeps Zoom within
                ' MinZoom and MaxZoom; only the wheel clamps here.
                mZoom = value
                Invalidate()
            End Set
        End Property

        Public Property Position As PointLatLng
            Get
                Return mPosition
            End Get
            Set(value As PointLatLng)
                mPosition = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Degrees the map is turned to the left.
        ''' </summary>
        Public Property Bearing As Single
            Get
                Return mBearing
            End Get
            Set(value As Single)
                mBearing = value
                Invalidate()
            End Set
        End Property

        Public Property ShowCenter As Boolean
            Get
                Return mShowCenter
            End Get
            Set(value As Boolean)
                mShowCenter = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Manager As GMaps
            Get
                Return GMaps.Instance
            End Get
        End Property

        ''' <summary>
        ''' The point's pixel in the whole world map at the current zoom, 256 · 2^Zoom pixels wide.
        ''' </summary>
        Private Sub WorldPixel(p As PointLatLng, ByRef x As Double, ByRef y As Double)
            Dim size As Double = 256 * Math.Pow(2, mZoom)
            Dim lat As Double = Math.Max(-85.05112878, Math.Min(85.05112878, p.Lat)) * Math.PI / 180
            x = (p.Lng + 180) / 360 * size
            y = (1 - Math.Log(Math.Tan(lat) + 1 / Math.Cos(lat)) / Math.PI) / 2 * size
        End Sub

        Private Function FromWorldPixel(x As Double, y As Double) As PointLatLng
            Dim size As Double = 256 * Math.Pow(2, mZoom)
            Dim lng As Double = x / size * 360 - 180
            Dim lat As Double = Math.Atan(Math.Sinh(Math.PI * (1 - 2 * y / size))) * 180 / Math.PI
            Return New PointLatLng(lat, lng)
        End Function

        ''' <summary>
        ''' The point on the control before the turn by Bearing, with Position at the centre.
        ''' </summary>
        Private Function LocalPixel(p As PointLatLng) As Point
            Dim x, y, cx, cy As Double
            WorldPixel(p, x, y)
            WorldPixel(mPosition, cx, cy)
            Return New Point(CInt(Width / 2 + x - cx), CInt(Height / 2 + y - cy))
        End Function

        ''' <summary>
        ''' Turns the drawing by Bearing degrees to the left round the control's centre.
        ''' </summary>
        Private Function BearingTransform() As Matrix
            Dim m As New Matrix
            m.RotateAt(-mBearing, New PointF(Width / 2.0F, Height / 2.0F))
            Return m
        End Function

        Public Sub UpdateRouteLocalPosition(route As GMapRoute)
            ' The route argument is ignored and the control is only repainted; routes are
            ' projected again on every Render, where GMap.NET computes the route's local points
            ' here.
            Invalidate()
        End Sub

        Public Function ToImage() As Image
            Dim bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(BackColor)
                ' The image holds only the overlays on a plain background, unlike GMap.NET, whose
                ' image also shows the map tiles.
                Render(g)
            End Using
            Return bmp
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Render(e.Graphics)
        End Sub

        Private Sub Render(g As Graphics)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim saved As GraphicsState = g.Save()
            g.MultiplyTransform(BearingTransform())
            For Each o As GMapOverlay In Overlays
                For Each poly As GMapPolygon In o.Polygons
                    If poly.Points.Count > 1 Then
                        Dim pts As Point() = poly.Points.Select(AddressOf LocalPixel).ToArray()
                        If poly.Fill IsNot Nothing Then g.FillPolygon(poly.Fill, pts)
                        If poly.Stroke IsNot Nothing Then g.DrawPolygon(poly.Stroke, pts)
                    End If
                Next
                For Each r As GMapRoute In o.Routes
                    If r.Points.Count > 1 AndAlso r.Stroke IsNot Nothing Then
                        g.DrawLines(r.Stroke, r.Points.Select(AddressOf LocalPixel).ToArray())
                    End If
                Next
                For Each m As GMapMarker In o.Markers
                    m.LocalPosition = LocalPixel(m.Position)
                    m.OnRender(g)
                Next
            Next
            If mShowCenter Then
                g.DrawLine(Pens.Red, Width \ 2 - 5, Height \ 2, Width \ 2 + 5, Height \ 2)
                g.DrawLine(Pens.Red, Width \ 2, Height \ 2 - 5, Width \ 2, Height \ 2 + 5)
            End If
            g.Restore(saved)
            ' The provider's name is written on a plain background; no tiles are drawn, unlike
            ' GMap.NET, which draws the provider's map tiles under the overlays.
            If mProvider IsNot Nothing Then g.DrawString(mProvider.Name, Font, Brushes.DimGray, 4, Height - Font.Height - 4)
        End Sub

        ''' <summary>
        ''' The map takes the focus when the mouse comes over it, so the wheel and the keys reach it.
        ''' </summary>
        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            Focus()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            If CanDragMap AndAlso e.Button = DragButton Then mDragStart = e.Location
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            mDragStart = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If mDragStart.HasValue Then
                ' The mouse moved on the turned map, so the move is turned back before the centre
                ' follows it.
                Dim d As PointF() = {New PointF(e.X - mDragStart.Value.X, e.Y - mDragStart.Value.Y)}
                Dim m As Matrix = BearingTransform()
                m.Invert()
                m.TransformVectors(d)
                Dim cx, cy As Double
                WorldPixel(mPosition, cx, cy)
                mDragStart = e.Location
                Position = FromWorldPixel(cx - d(0).X, cy - d(0).Y)
            Else
                ShowMarkerUnder(e.Location)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        ''' <summary>
        ''' Shows the tooltip of the marker under the mouse and raises OnMarkerEnter when the mouse
        ''' comes onto a marker.
        ''' </summary>
        Private Sub ShowMarkerUnder(location As Point)
            Dim pts As Point() = {location}
            Dim m As Matrix = BearingTransform()
            m.Invert()
            m.TransformPoints(pts)
            Dim found As GMapMarker = Nothing
            For Each o As GMapOverlay In Overlays
                For Each mk As GMapMarker In o.Markers
                    mk.LocalPosition = LocalPixel(mk.Position)
                    If mk.Bounds.Contains(pts(0)) Then found = mk
                Next
            Next
            If found Is mHoverMarker Then Return
            mHoverMarker = found
            If found Is Nothing Then
                mToolTip.Hide(Me)
            Else
                mToolTip.Show(found.ToolTipText, Me, location.X + 12, location.Y + 12)
                RaiseEvent OnMarkerEnter(found)
            End If
        End Sub

        ''' <summary>
        ''' One zoom step per wheel notch within MinZoom and MaxZoom, before MouseWheel is raised.
        ''' </summary>
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            Dim steps As Integer = Math.Sign(e.Delta) * Math.Max(1, Math.Abs(e.Delta) \ SystemInformation.MouseWheelScrollDelta)
            Zoom = Math.Max(MinZoom, Math.Min(MaxZoom, Math.Round(mZoom) + steps))
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return True
        End Function
    End Class

End Namespace

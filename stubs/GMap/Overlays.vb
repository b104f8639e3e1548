' Stand-in for GMap.NET (namespace GMap.NET.WindowsForms): the overlays and what they hold.
Imports System.Collections.ObjectModel
Imports GMap.NET

Namespace GMap.NET.WindowsForms

    Public Class GMapOverlay
        Public ReadOnly Property Id As String
        ''' <summary>
        ''' Plain lists: adding or removing markers, routes or polygons does not repaint the
        ''' control, unlike GMap.NET, whose overlay collections notify the control.
        ''' </summary>
        Public ReadOnly Property Markers As New List(Of GMapMarker)
        Public ReadOnly Property Routes As New List(Of GMapRoute)
        Public ReadOnly Property Polygons As New List(Of GMapPolygon)

        Public Sub New(id As String)
            Me.Id = id
        End Sub
    End Class

    ''' <summary>
    ''' The control's overlays; every change repaints the control.
    ''' </summary>
    Public Class GMapOverlayCollection
        Inherits Collection(Of GMapOverlay)
        Private ReadOnly mOwner As Control

        Friend Sub New(owner As Control)
            mOwner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GMapOverlay)
            MyBase.InsertItem(index, item)
            mOwner.Invalidate()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As GMapOverlay)
            MyBase.SetItem(index, item)
            mOwner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            mOwner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            mOwner.Invalidate()
        End Sub
    End Class

    Public Class GMapMarker
        Public Property Position As PointLatLng
        Public Property ToolTipText As String
        ''' <summary>
        ''' The marker's point on the control, set each time the control draws it.
        ''' </summary>
        Public Property LocalPosition As Point

        Public Sub New(p As PointLatLng)
            Position = p
        End Sub

        ''' <summary>
        ''' The area round LocalPosition that the marker covers, used to find the marker under the
        ''' mouse.
        ''' </summary>
        Public Overridable ReadOnly Property Bounds As Rectangle
            Get
                Return New Rectangle(LocalPosition.X - 4, LocalPosition.Y - 4, 9, 9)
            End Get
        End Property

        ''' <summary>
        ''' Draws a red dot, unlike GMap.NET, whose base marker draws nothing.
        ''' </summary>
        Public Overridable Sub OnRender(g As Graphics)
            g.FillEllipse(Brushes.Red, Bounds)
        End Sub
    End Class

    Public Class GMapRoute
        Public ReadOnly Property Name As String
        Public ReadOnly Property Points As New List(Of PointLatLng)
        Public Property Stroke As New Pen(Color.MidnightBlue, 3)

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            Me.Points.AddRange(points)
            Me.Name = name
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class GMapPolygon
        Public ReadOnly Property Name As String
        Public ReadOnly Property Points As New List(Of PointLatLng)
        Public Property Fill As Brush = New SolidBrush(Color.FromArgb(155, Color.MidnightBlue))
        Public Property Stroke As New Pen(Color.MidnightBlue, 5)

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            Me.Points.AddRange(points)
            Me.Name = name
        End Sub
    End Class

End Namespace

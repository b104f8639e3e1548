' Stand-in for GMap.NET (namespace GMap.NET.WindowsForms.Markers): a marker drawn as a bitmap or,
' for a built-in type, as a plain dot.
Imports GMap.NET

Namespace GMap.NET.WindowsForms.Markers

    ''' <summary>
    ''' The built-in marker types. PGT only casts the numbers 1 to 37 to it, and every type is drawn
    ''' as the same dot.
    ''' </summary>
    Public Enum GMarkerGoogleType
        none = 0
    End Enum

    Public Class GMarkerGoogle
        Inherits GMapMarker
        Private ReadOnly mBitmap As Bitmap

        Public Sub New(p As PointLatLng, bitmap As Bitmap)
            MyBase.New(p)
            mBitmap = bitmap
        End Sub

        Public Sub New(p As PointLatLng, type As GMarkerGoogleType)
            MyBase.New(p)
        End Sub

        ''' <summary>
        ''' A bitmap stands with its bottom centre on the point; a dot is centred on it.
        ''' </summary>
        Public Overrides ReadOnly Property Bounds As Rectangle
            Get
                If mBitmap Is Nothing Then Return MyBase.Bounds
                Return New Rectangle(LocalPosition.X - mBitmap.Width \ 2, LocalPosition.Y - mBitmap.Height, mBitmap.Width, mBitmap.Height)
            End Get
        End Property

        Public Overrides Sub OnRender(g As Graphics)
            If mBitmap Is Nothing Then
                MyBase.OnRender(g)
            Else
                g.DrawImage(mBitmap, Bounds)
            End If
        End Sub
    End Class

End Namespace

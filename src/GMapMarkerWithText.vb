' Map marker that draws its caption in black default-font text, horizontally centered just above
' the marker's screen position, after the base rendering.
Imports GMap.NET.WindowsForms
Imports GMap.NET
Imports System.Drawing

Public Class GMapMarkerWithText
    Inherits GMapMarker

    Public Property Text As String

    Public Sub New(p As PointLatLng, markerText As String)
        MyBase.New(p)
        Me.Text = markerText
    End Sub

    Public Overrides Sub OnRender(g As Graphics)
        MyBase.OnRender(g)

        ' Example: a 40x12 caption at local position (100,50) is drawn from (80,38).
        Dim s As SizeF = g.MeasureString(Me.Text, SystemFonts.DefaultFont)

        ' Center text horizontally, place above the marker position
        Dim offset As New PointF(LocalPosition.X - s.Width / 2, LocalPosition.Y - s.Height)

        g.DrawString(Me.Text, SystemFonts.DefaultFont, Brushes.Black, offset)
    End Sub
End Class

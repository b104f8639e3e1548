' Stand-in for GMap.NET (namespace GMap.NET): the point type and the cache mode that PGT sets.
Imports System.Globalization

Namespace GMap.NET

    Public Structure PointLatLng
        Public Property Lat As Double
        Public Property Lng As Double

        Public Sub New(lat As Double, lng As Double)
            Me.Lat = lat
            Me.Lng = lng
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{{Lat={0}, Lng={1}}}", Lat, Lng)
        End Function
    End Structure

    Public Enum AccessMode
        ServerOnly
        ServerAndCache
    End Enum

    ''' <summary>
    ''' The map tiles are not fetched here, so the mode is only kept.
    ''' </summary>
    Public Class GMaps
        Public Shared ReadOnly Property Instance As New GMaps
        Public Property Mode As AccessMode = AccessMode.ServerAndCache
    End Class

End Namespace

' Stand-in for GMap.NET (namespace GMap.NET.MapProviders): a provider only holds its name, which
' the stand-in control writes in a corner of the map.
Namespace GMap.NET.MapProviders

    ''' <summary>
    ''' Unlike GMap.NET's abstract GMapProvider, this class can be built directly, as the Google
    ''' entries below are.
    ''' </summary>
    Public Class GMapProvider
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class BingMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingMapProvider("Bing Map")

        Protected Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class

    Public Class BingHybridMapProvider
        Inherits BingMapProvider
        Public Shared Shadows ReadOnly Instance As New BingHybridMapProvider

        Private Sub New()
            MyBase.New("Bing Hybrid Map")
        End Sub
    End Class

    Public Class BingSatelliteMapProvider
        Inherits BingMapProvider
        Public Shared Shadows ReadOnly Instance As New BingSatelliteMapProvider

        Private Sub New()
            MyBase.New("Bing Satellite Map")
        End Sub
    End Class

    Public Class GMapProviders
        Public Shared ReadOnly BingMap As GMapProvider = BingMapProvider.Instance
        Public Shared ReadOnly GoogleMap As New GMapProvider("Google Map")
        Public Shared ReadOnly GoogleTerrainMap As New GMapProvider("Google Terrain Map")
    End Class

End Namespace

Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.IO
Imports Microsoft.Win32
Imports System.Net.Http
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Threading.Tasks
Imports System.Globalization

Module mPGT

    Public xNL As String = Environment.NewLine
    Public xSlash As String = System.IO.Path.DirectorySeparatorChar
    Public sOpenDir As String = ""
    Public sSaveDir As String = ""
    Public sDragMouseButton As String = "" 'left, right, middle
    Public NumRecentFile As Integer = 4

    Private Class NominatimResult
        <JsonPropertyName("lat")>
        Public Property Lat As String
        <JsonPropertyName("lon")>
        Public Property Lon As String
    End Class

    Public Async Function GetLatLngFromCityAsync(cityName As String) As Task(Of PointLatLng?)
        Try
            ' Escaping keeps spaces, commas or "&" in the city name inside the q parameter. With
            ' limit=1, only the best match is returned.
            ' PGT_NOMINATIM_URL, e.g. http://127.0.0.1:8089, points the lookup at another server
            ' with the same API; the public host stays the default.
            Dim url As String = $"{If(Environment.GetEnvironmentVariable("PGT_NOMINATIM_URL"), "https://nominatim.openstreetmap.org")}/search?q={Uri.EscapeDataString(cityName)}&format=json&limit=1"

            Using client As New HttpClient()
                ' Nominatim's usage policy asks clients to identify themselves with a User-Agent.
                client.DefaultRequestHeaders.UserAgent.ParseAdd("PGT")
                Dim response As String = Await client.GetStringAsync(url)
                Dim options As New JsonSerializerOptions With {.PropertyNameCaseInsensitive = True}
                Dim results As List(Of NominatimResult) = JsonSerializer.Deserialize(Of List(Of NominatimResult))(response, options)

                If results IsNot Nothing AndAlso results.Count > 0 Then
                    ' The lat and lon values arrive as JSON strings. The invariant culture makes
                    ' "48.85" parse correctly under comma-decimal locales.
                    Dim lat As Double = Double.Parse(results(0).Lat, CultureInfo.InvariantCulture)
                    Dim lon As Double = Double.Parse(results(0).Lon, CultureInfo.InvariantCulture)
                    Return New PointLatLng(lat, lon)
                End If
            End Using

        Catch ex As Exception
            ' Network, JSON and number-format errors are shown to the user and not rethrown.
            MessageBox.Show("Geocoding failed: " & ex.Message)
        End Try

        ' Nothing covers both "no match found" and a failed lookup.
        Return Nothing
    End Function
End Module

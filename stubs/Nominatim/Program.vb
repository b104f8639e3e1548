' Stand-in for the geocoding service (Nominatim search API): answers
' GET /search?q=Ottawa,Canada&format=json&limit=1 with [{"lat":"45.4215","lon":"-75.6972"}], the
' first place in its table that the query names, or [] when none does.
' Run: mono Nominatim.exe 8089   (listens on http://127.0.0.1:8089/ until stopped)
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Module Program
    ''' <summary>
    ''' City, country, lat, lon. A name used twice (London) lists the better-known place first, which
    ''' a query without a country gets.
    ''' </summary>
    Private ReadOnly Places As String(,) = {
        {"Ottawa", "Canada", "45.4215", "-75.6972"}, {"Toronto", "Canada", "43.6532", "-79.3832"},
        {"Montreal", "Canada", "45.5017", "-73.5673"}, {"Quebec", "Canada", "46.8139", "-71.2080"},
        {"Vancouver", "Canada", "49.2827", "-123.1207"}, {"Calgary", "Canada", "51.0447", "-114.0719"},
        {"Winnipeg", "Canada", "49.8951", "-97.1384"}, {"Halifax", "Canada", "44.6488", "-63.5752"},
        {"London", "United Kingdom", "51.5074", "-0.1278"}, {"London", "Canada", "42.9849", "-81.2453"},
        {"Paris", "France", "48.8566", "2.3522"}, {"Berlin", "Germany", "52.5200", "13.4050"},
        {"Madrid", "Spain", "40.4168", "-3.7038"}, {"Rome", "Italy", "41.9028", "12.4964"},
        {"Amsterdam", "Netherlands", "52.3676", "4.9041"}, {"Brussels", "Belgium", "50.8503", "4.3517"},
        {"Vienna", "Austria", "48.2082", "16.3738"}, {"Stockholm", "Sweden", "59.3293", "18.0686"},
        {"Oslo", "Norway", "59.9139", "10.7522"}, {"Copenhagen", "Denmark", "55.6761", "12.5683"},
        {"Helsinki", "Finland", "60.1699", "24.9384"}, {"Dublin", "Ireland", "53.3498", "-6.2603"},
        {"Lisbon", "Portugal", "38.7223", "-9.1393"}, {"Athens", "Greece", "37.9838", "23.7275"},
        {"Moscow", "Russia", "55.7558", "37.6173"}, {"Cairo", "Egypt", "30.0444", "31.2357"},
        {"Nairobi", "Kenya", "-1.2921", "36.8219"}, {"Cape Town", "South Africa", "-33.9249", "18.4241"},
        {"New York", "United States", "40.7128", "-74.0060"}, {"Washington", "United States", "38.9072", "-77.0369"},
        {"Chicago", "United States", "41.8781", "-87.6298"}, {"Los Angeles", "United States", "34.0522", "-118.2437"},
        {"Mexico City", "Mexico", "19.4326", "-99.1332"}, {"Lima", "Peru", "-12.0464", "-77.0428"},
        {"Buenos Aires", "Argentina", "-34.6037", "-58.3816"}, {"Santiago", "Chile", "-33.4489", "-70.6693"},
        {"Rio de Janeiro", "Brazil", "-22.9068", "-43.1729"}, {"Sao Paulo", "Brazil", "-23.5505", "-46.6333"},
        {"Beijing", "China", "39.9042", "116.4074"}, {"Shanghai", "China", "31.2304", "121.4737"},
        {"Tokyo", "Japan", "35.6762", "139.6503"}, {"Seoul", "South Korea", "37.5665", "126.9780"},
        {"New Delhi", "India", "28.6139", "77.2090"}, {"Mumbai", "India", "19.0760", "72.8777"},
        {"Bangkok", "Thailand", "13.7563", "100.5018"}, {"Singapore", "Singapore", "1.3521", "103.8198"},
        {"Sydney", "Australia", "-33.8688", "151.2093"}, {"Melbourne", "Australia", "-37.8136", "144.9631"},
        {"Auckland", "New Zealand", "-36.8485", "174.7633"}}

    ''' <summary>
    ''' Lower case, commas and runs of spaces as one space: "Ottawa,  Canada" gives "ottawa canada".
    ''' </summary>
    Private Function Norm(s As String) As String
        Return Regex.Replace(If(s, "").ToLowerInvariant(), "[\s,]+", " ").Trim()
    End Function

    ''' <summary>
    ''' The JSON answer for a query naming a city alone or a city and its country, e.g. "Ottawa" or
    ''' "Ottawa, Canada"; "[]" for anything else.
    ''' </summary>
    Private Function Search(q As String) As String
        Dim sQuery As String = Norm(q)
        For i As Integer = 0 To Places.GetUpperBound(0)
            Dim sCity As String = Norm(Places(i, 0))
            If sQuery = sCity OrElse sQuery = sCity & " " & Norm(Places(i, 1)) Then
                Return "[{""lat"":""" & Places(i, 2) & """,""lon"":""" & Places(i, 3) & """}]"
            End If
        Next
        Return "[]"
    End Function

    Sub Main(args As String())
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Geocoding stand-in listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim sBody As String = "[]"
            ctx.Response.StatusCode = 200
            If ctx.Request.Url.AbsolutePath = "/search" Then
                sBody = Search(ctx.Request.QueryString("q"))
            Else
                ctx.Response.StatusCode = 404
            End If
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(sBody)
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Sub
End Module

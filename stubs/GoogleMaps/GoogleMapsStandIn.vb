' Stand-in for the Google Maps Static and Elevation web services, which this machine cannot reach.
' It serves /maps/api/staticmap and /maps/api/elevation/json on 127.0.0.1 at the port given to it.
' A map renderer is not rebuilt: a static map is a plain picture of the requested size with the centre,
' zoom and marker label written on it. There is no terrain data here either: an elevation is worked
' out from the coordinates alone.

Module GoogleMapsStandIn

    Sub Main(args As String())
        Dim port = If(args.Length > 0, args(0), "8089")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Google Maps stand-in on http://127.0.0.1:" & port)
        Do
            Dim context = listener.GetContext()
            Try
                Serve(context)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                context.Response.StatusCode = 500
            End Try
            context.Response.Close()
        Loop
    End Sub

    Private Sub Serve(context As HttpListenerContext)
        Dim request = context.Request
        Dim response = context.Response
        Dim hasKey = Not String.IsNullOrEmpty(request.QueryString("key"))
        Select Case request.Url.AbsolutePath
            Case "/maps/api/staticmap"
                If Not hasKey Then
                    response.StatusCode = 403
                    Send(response, "text/plain", "The Google Maps Platform server rejected your request. You must use an API key to authenticate each request.")
                    Return
                End If
                Send(response, "image/jpeg", StaticMap(request.QueryString))
            Case "/maps/api/elevation/json"
                If Not hasKey Then
                    Send(response, "application/json", "{""error_message"": ""You must use an API key to authenticate each request to Google Maps Platform APIs."", ""results"": [], ""status"": ""REQUEST_DENIED""}")
                    Return
                End If
                Send(response, "application/json", ElevationJson(request.QueryString("locations")))
            Case Else
                response.StatusCode = 404
                Send(response, "text/plain", "Not Found")
        End Select
    End Sub

    Private Sub Send(response As HttpListenerResponse, contentType As String, body As String)
        Send(response, contentType, Encoding.UTF8.GetBytes(body))
    End Sub

    Private Sub Send(response As HttpListenerResponse, contentType As String, body As Byte())
        response.ContentType = contentType
        response.ContentLength64 = body.Length
        response.OutputStream.Write(body, 0, body.Length)
    End Sub

    ''' <summary>A WxH JPEG (size=WxH) with the centre, zoom and marker label of the request written on it.</summary>
    Private Function StaticMap(query As Specialized.NameValueCollection) As Byte()
        Dim size = If(query("size"), "640x640").Split("x"c)
        Dim width = Integer.Parse(size(0)), height = Integer.Parse(size(1))
        Dim markers = If(query("markers"), "")
        Dim labelAt = markers.IndexOf("label:")
        Dim label = If(labelAt < 0, "", markers.Substring(labelAt + 6).Split("|"c)(0))
        Using picture As New Bitmap(width, height)
            Using g = Graphics.FromImage(picture)
                g.Clear(Color.DarkOliveGreen)
                Using font As New Font(FontFamily.GenericSansSerif, 12)
                    g.DrawString("center " & query("center") & vbLf & "zoom " & query("zoom") & vbLf & "marker " & label, font, Brushes.White, 8, 8)
                End Using
                g.FillEllipse(Brushes.Red, width \ 2 - 6, height \ 2 - 6, 12, 12)
            End Using
            Using stream As New MemoryStream()
                picture.Save(stream, ImageFormat.Jpeg)
                Return stream.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>The service's reply for locations=LAT,LNG, with an elevation worked out from the coordinates.</summary>
    Private Function ElevationJson(locations As String) As String
        Dim parts = If(locations, "0,0").Split(","c)
        Dim lat = Double.Parse(parts(0), CultureInfo.InvariantCulture)
        Dim lng = Double.Parse(parts(1), CultureInfo.InvariantCulture)
        Dim elevation = 200 + 1500 * Math.Abs(Math.Sin(lat * Math.PI / 180) * Math.Cos(lng * Math.PI / 90))
        Return String.Format(CultureInfo.InvariantCulture,
            "{{""results"": [{{""elevation"": {0}, ""location"": {{""lat"": {1}, ""lng"": {2}}}, ""resolution"": 152.7032318115234}}], ""status"": ""OK""}}",
            elevation.ToString("0.##########", CultureInfo.InvariantCulture), lat.ToString("R", CultureInfo.InvariantCulture), lng.ToString("R", CultureInfo.InvariantCulture))
    End Function
End Module

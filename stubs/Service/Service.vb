' A stand-in for the song service at http://www.songswitch.example/api, which cannot be had here.
' The program reaches it through the http_proxy setting. It listens on the port given as its
' argument (8642 by default), records each reported song under its installation and playlist,
' prints one line per report, and answers with the playlist as stored so far.
Imports System.Net
Imports System.Xml.Linq

Module Service
    Private ReadOnly Fields() As String = {"version", "installation[unique_id]", "playlist[unique_id]", "playlist[change_every]", "playlist[duration]", "song[artist]", "song[album]", "song[track]", "song[force_change]"}
    Private Playlists As New Dictionary(Of String, XElement)

    Sub Main(ByVal Args() As String)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & If(Args.Length > 0, Args(0), "8642") & "/")
        listener.Start()
        Console.WriteLine("Service: listening")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim status As Integer = 200
            Dim reply As String = ""
            Try
                reply = Answer(context.Request).ToString()
            Catch ex As Exception
                status = 400
                reply = ex.Message
            End Try
            Dim body() As Byte = Text.Encoding.UTF8.GetBytes(reply)
            context.Response.StatusCode = status
            context.Response.ContentType = If(status = 200, "text/xml", "text/plain")
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    ' Records the reported song under its installation and playlist; returns that playlist.
    Private Function Answer(ByVal Request As HttpListenerRequest) As XElement
        If Request.HttpMethod <> "POST" OrElse Request.Url.AbsolutePath <> "/api" Then
            Throw New ArgumentException("Only POST /api is served")
        End If
        Dim form As Specialized.NameValueCollection = Web.HttpUtility.ParseQueryString(New IO.StreamReader(Request.InputStream).ReadToEnd())
        For Each field As String In Fields
            If form(field) Is Nothing Then Throw New ArgumentException("Missing " & field)
        Next
        Dim key As String = form("installation[unique_id]") & "/" & form("playlist[unique_id]")
        If Not Playlists.ContainsKey(key) Then
            Playlists(key) = New XElement("playlist", New XAttribute("installation", form("installation[unique_id]")), New XAttribute("unique_id", form("playlist[unique_id]")))
        End If
        Dim playlist As XElement = Playlists(key)
        playlist.SetAttributeValue("change_every", form("playlist[change_every]"))
        playlist.SetAttributeValue("duration", form("playlist[duration]"))
        playlist.Add(New XElement("song", New XAttribute("artist", form("song[artist]")), New XAttribute("album", form("song[album]")), New XAttribute("track", form("song[track]")), New XAttribute("force_change", form("song[force_change]"))))
        Console.WriteLine("Service: report {0} of playlist {1}: version={2} installation={3} change_every={4} duration={5} force_change={6} song={7} / {8} / {9}",
            playlist.Elements("song").Count(), form("playlist[unique_id]"), form("version"), form("installation[unique_id]"),
            form("playlist[change_every]"), form("playlist[duration]"), form("song[force_change]"), form("song[artist]"), form("song[album]"), form("song[track]"))
        Return playlist
    End Function
End Module

' Stand-in for the web search and the lyric blogs, servers that can't be had here. The program
' reaches it through the http_proxy variable, so every request arrives with its whole URL.
' /search answers with a results page of the matching posts; any other path is a post of posts.txt.
Public Module LyricServer
    Public Const Port As Integer = 8123

    Class Post
        Public Url As Uri
        Public Title As String
        Public Lines As New List(Of String)
    End Class

    Dim posts As New List(Of Post)

    Sub Main()
        Start()
        Console.WriteLine("Lyric server on port " & Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ' Loads the posts and serves requests on a background thread.
    Public Sub Start()
        Using reader As New StreamReader(GetType(Post).Assembly.GetManifestResourceStream("posts.txt"))
            While reader.Peek <> -1
                Dim line As String = reader.ReadLine()
                If line.StartsWith("http://") Then
                    posts.Add(New Post With {.Url = New Uri(line), .Title = reader.ReadLine()})
                Else
                    posts.Last().Lines.Add(line)
                End If
            End While
        End Using
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & Port & "/")
        listener.Start()
        Dim serve As New Threading.Thread(Sub()
                                              While True
                                                  Answer(listener.GetContext())
                                              End While
                                          End Sub)
        serve.IsBackground = True
        serve.Start()
    End Sub

    Sub Answer(ByVal context As HttpListenerContext)
        Dim url As New Uri(context.Request.RawUrl)
        Dim html As String = Nothing
        If url.AbsolutePath = "/search" Then
            html = "<html><body><div id=""ires"">" & String.Concat(Search(context.Request.QueryString("q")).Select(
                Function(p) "<h3><a href=""" & p.Url.AbsoluteUri & """>" & WebUtility.HtmlEncode(p.Title) & "</a></h3>")) & "</div></body></html>"
        Else
            Dim post As Post = posts.Find(Function(p) p.Url.Host = url.Host AndAlso p.Url.AbsolutePath = url.AbsolutePath)
            If post IsNot Nothing Then
                html = "<html><body><h3 class=""post-title"">" & WebUtility.HtmlEncode(post.Title) & "</h3><div class=""post-body entry-content"">" &
                    String.Join("<br>", post.Lines.Select(AddressOf WebUtility.HtmlEncode)) & "</div></body></html>"
            End If
        End If
        context.Response.StatusCode = If(html Is Nothing, 404, 200)
        Dim body() As Byte = Text.Encoding.UTF8.GetBytes(If(html, "Not found"))
        context.Response.ContentType = "text/html; charset=utf-8"
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

    ' The word "lyrics" is left out and a site: term keeps the hosts that end with it. A post
    ' matches by the other words found in its title and text, the most found first.
    Function Search(ByVal query As String) As IEnumerable(Of Post)
        Dim site As String = ""
        Dim words As New List(Of String)
        For Each word As String In query.ToLower().Split(" "c)
            If word.StartsWith("site:") Then
                site = word.Substring(5)
            ElseIf word <> "" AndAlso word <> "lyrics" Then
                words.Add(word)
            End If
        Next
        Return From p In posts
               Where p.Url.Host.EndsWith(site)
               Let found = Regex.Split((p.Title & " " & String.Join(" ", p.Lines)).ToLower(), "\W+")
               Let score = words.Where(Function(w) found.Contains(w)).Count()
               Where score > 0
               Order By score Descending
               Select p
    End Function
End Module

' Stand-in for the two web sites that CollectKeywordTool visits: the keyword directory d.hatena.ne.jp and
' the search site search.bing.com / www.bing.com. The program reaches it as its HTTP proxy
' (http_proxy=http://127.0.0.1:PORT), so it answers by the requested host. It listens on 127.0.0.1 alone;
' HttpListener there refuses a proxy's requests for other hosts, so a TcpListener reads them.
' Usage: SiteServer PORT [KEYWORD_FILE [PHRASE_FILE]], UTF-8 files with one entry a line, keywords newest
' first; keywords.txt and phrases.txt beside the program by default.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Start hands each accepted connection to the thread pool, where Answer chooses a page by host and
''' path and writes one response. The keyword and phrase files are read again for every page, so
''' editing them changes later answers without a restart.
''' </summary>
Public Module SiteServer

    Private Const PAGE_SIZE As Integer = 20
    Private Const MAX_RELATED As Integer = 8

    Sub Main(ByVal args() As String)
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim port As Integer = Start(CInt(args(0)),
                                    If(args.Length > 1, args(1), Path.Combine(dir, "keywords.txt")),
                                    If(args.Length > 2, args(2), Path.Combine(dir, "phrases.txt")))
        Console.WriteLine("http_proxy=http://127.0.0.1:" & port)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' 127.0.0.1 の port (0 なら空いているポート) で応答を始め、そのポートを返します。
    ''' </summary>
    Public Function Start(ByVal port As Integer, ByVal keywordFile As String, ByVal phraseFile As String) As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim loopThread As New Thread(Sub()
                                         Do
                                             Dim client As TcpClient = listener.AcceptTcpClient()
                                             ThreadPool.QueueUserWorkItem(Sub() Answer(client, keywordFile, phraseFile))
                                         Loop
                                     End Sub) With {.IsBackground = True}
        loopThread.Start()
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Sub Answer(ByVal client As TcpClient, ByVal keywordFile As String, ByVal phraseFile As String)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                ' A proxy's request line holds the whole address: GET http://host/path?query HTTP/1.1
                Dim url As New Uri(reader.ReadLine().Split(" "c)(1))
                ' Headers are skipped, any request body is left unread and the connection closes
                ' after one answer, so unlike a real proxy or site it serves no POST data and no
                ' keep-alive.
                Do While Not String.IsNullOrEmpty(reader.ReadLine())
                Loop
                Dim status As String = "200 OK"
                Dim location As String = ""
                Dim body As String
                Select Case url.Host & url.AbsolutePath
                    Case "d.hatena.ne.jp/keywordlist"
                        body = DirectoryPage(Param(url, "page"), keywordFile)
                    Case "search.bing.com/results.aspx"
                        status = "302 Found"
                        location = "Location: http://www.bing.com/" & If(Param(url, "q") = "", "", "search?q=" & WebUtility.UrlEncode(Param(url, "q"))) & vbCrLf
                        body = ""
                    Case "www.bing.com/"
                        body = "<html><head><title>Bing</title></head><body><FORM id=sb_form action=/search method=get>" &
                            "<TEXTAREA id=sb_form_q name=q></TEXTAREA><INPUT id=sb_form_go type=submit value=検索></FORM></body></html>"
                    Case "www.bing.com/search"
                        body = ResultsPage(Param(url, "q"), phraseFile)
                    Case Else
                        status = "404 Not Found"
                        body = "<html><head><title>404 Not Found</title></head><body></body></html>"
                End Select
                Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
                Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & location &
                    "Content-Type: text/html; charset=utf-8" & vbCrLf & "Content-Length: " & bytes.Length & vbCrLf &
                    "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(bytes, 0, bytes.Length)
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        End Try
    End Sub

    Private Function Param(ByVal url As Uri, ByVal name As String) As String
        For Each pair As String In url.Query.TrimStart("?"c).Split("&"c)
            Dim nameValue() As String = pair.Split({"="c}, 2)
            If nameValue(0) = name AndAlso nameValue.Length = 2 Then
                Return WebUtility.UrlDecode(nameValue(1))
            End If
        Next
        Return ""
    End Function

    Private Function ReadLines(ByVal file As String) As String()
        Return System.IO.File.ReadAllLines(file, Encoding.UTF8).Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToArray()
    End Function

    ''' <summary>
    ''' マークアップの特殊文字だけを文字参照にします(日本語はそのまま)
    ''' </summary>
    Private Function HtmlEncode(ByVal text As String) As String
        Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    ''' <summary>
    ''' キーワード一覧の1ページ(新しい順に20件)と、次のページがあればそのリンク
    ''' </summary>
    Private Function DirectoryPage(ByVal pageParam As String, ByVal keywordFile As String) As String
        Dim keywords() As String = ReadLines(keywordFile)
        Dim page As Integer = If(pageParam = "", 1, CInt(pageParam))
        Dim html As New StringBuilder("<html><head><title>キーワード一覧</title></head><body><UL>" & vbCrLf)
        For Each keyword As String In keywords.Skip((page - 1) * PAGE_SIZE).Take(PAGE_SIZE)
            html.Append("<LI><A class=keyword href=""/keyword/" & Uri.EscapeDataString(keyword) & """>" & HtmlEncode(keyword) & "</A></LI>" & vbCrLf)
        Next
        html.Append("</UL>")
        If keywords.Length > page * PAGE_SIZE Then
            html.Append("<A href=""/keywordlist?r=1&amp;s=created&amp;page=" & (page + 1) & """>次の20件</A>")
        End If
        Return html.Append("</body></html>").ToString()
    End Function

    ''' <summary>
    ''' 検索結果: 検索語を含む語句(検索語そのものは除く)を最大8件、IE が渡したとおりの関連検索のマークアップで
    ''' </summary>
    Private Function ResultsPage(ByVal query As String, ByVal phraseFile As String) As String
        Dim encoded As String = HtmlEncode(query)
        Dim html As New StringBuilder("<html><head><title>" & encoded & " - Bing</title></head><body><DIV id=b_content><P>" & encoded & " の検索結果</P></DIV>")
        Dim related() As String = ReadLines(phraseFile).Where(Function(p) p <> query AndAlso p.Contains(query)).Take(MAX_RELATED).ToArray()
        If related.Length > 0 Then
            html.Append("<DIV class=qscolumn><H2>関連する検索</H2><UL>" & vbCrLf)
            html.Append(String.Join(vbCrLf, related.Select(Function(p, i) "<LI><A href=""/search?q=" & WebUtility.UrlEncode(p) & "&amp;FORM=QSRE" & (i + 1) & """>" &
                HtmlEncode(p).Replace(encoded, "<STRONG>" & encoded & "</STRONG>") & "</A></LI>")))
            html.Append("</UL></DIV><DIV class=adB></DIV>")
        End If
        Return html.Append("</body></html>").ToString()
    End Function

End Module

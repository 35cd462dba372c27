' Stand-in for the affiliate site that the program walks: sign-out, sign-in, the network main
' page, the build-links search form, its results and the get-html pages, served by HttpListener
' on 127.0.0.1. It keeps sessions by cookie and searches its own product list (products.txt:
' an ASIN and a title a line) for every word of the keyword.
' Usage: Site.exe PORT ACCOUNT PASSWORD
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web

Module Site
    Private Const Home As String = "https://affiliate.amazon.co.jp/"
    Private Const BuildLinks As String = "/gp/associates/network/build-links/individual/"
    Private Const PerPage As Integer = 4

    Private account As String
    Private password As String
    Private products As String()()
    Private ReadOnly sessions As New Dictionary(Of String, String)

    Sub Main(args As String())
        account = args(1)
        password = args(2)
        products = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "products.txt"), Encoding.UTF8).
            Where(Function(line) line.Contains(vbTab)).Select(Function(line) line.Split(vbTab(0))).ToArray()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" + args(0) + "/")
        listener.Start()
        Console.WriteLine("site listening on port " + args(0))
        While True
            Dim context = listener.GetContext()
            Try
                Serve(context.Request, context.Response)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            End Try
            context.Response.Close()
        End While
    End Sub

    Private Sub Serve(request As HttpListenerRequest, response As HttpListenerResponse)
        Dim path = request.Url.AbsolutePath
        Dim query = request.QueryString
        Dim token = If(request.Cookies("session-token") Is Nothing, "", request.Cookies("session-token").Value)
        Dim signedIn As String = Nothing
        sessions.TryGetValue(token, signedIn)

        If path = "/gp/flex/associates/sign-out.html" Then
            sessions.Remove(token)
            Redirect(response, Home)
        ElseIf path = "/" Then
            If request.HttpMethod = "POST" Then
                Dim form = HttpUtility.ParseQueryString(New StreamReader(request.InputStream, Encoding.UTF8).ReadToEnd(), Encoding.UTF8)
                If form("username") = account AndAlso form("password") = password Then
                    token = Guid.NewGuid().ToString("N")
                    sessions(token) = account
                    response.Headers.Add("Set-Cookie", "session-token=" + token + "; path=/")
                    Redirect(response, "/gp/associates/network/main.html")
                    Return
                End If
            End If
            Page(response, "サインイン", "<form method=""post"" action=""/"">ID <input type=""text"" name=""username"">" +
                 " パスワード <input type=""password"" name=""password""> <input type=""submit"" value=""サインイン""></form>")
        ElseIf Not path.StartsWith("/gp/associates/") Then
            response.StatusCode = 404
            Page(response, "見つかりません", "見つかりません")
        ElseIf signedIn Is Nothing Then
            Redirect(response, Home)
        ElseIf path = "/gp/associates/network/main.html" Then
            Page(response, "ホーム", "<a href=""" + BuildLinks + "main.html"">商品リンクを作成</a>")
        ElseIf path = BuildLinks + "main.html" AndAlso query("fieldKeywords") Is Nothing Then
            Page(response, "商品リンク", SearchForm(""))
        ElseIf path = BuildLinks + "main.html" Then
            Page(response, "商品リンク", SearchForm(query("fieldKeywords")) + Results(query("fieldKeywords"), If(query("page"), "1")))
        ElseIf path = BuildLinks + "get-html.html" Then
            Dim product = products.FirstOrDefault(Function(p) p(0) = query("asin"))
            If product Is Nothing Then
                response.StatusCode = 404
                Page(response, "見つかりません", "見つかりません")
                Return
            End If
            Dim tag = "<a href=""https://www.amazon.co.jp/dp/" + product(0) + "/?tag=" + Uri.EscapeDataString(signedIn) + """>" +
                      HttpUtility.HtmlEncode(product(1)) + "</a>"
            Page(response, "リンク HTML", "<textarea id=""served_html_box"" rows=""5"" cols=""80"">" + HttpUtility.HtmlEncode(tag) + "</textarea>")
        Else
            response.StatusCode = 404
            Page(response, "見つかりません", "見つかりません")
        End If
    End Sub

    Private Function SearchForm(keyword As String) As String
        Return "<form id=""productLinkSearch"" method=""get"" action=""" + BuildLinks + "main.html"">" +
               "<input type=""hidden"" name=""__mk_ja_JP"" value=""カタカナ"">" +
               "<input type=""text"" name=""fieldKeywords"" value=""" + HttpUtility.HtmlAttributeEncode(keyword) + """>" +
               "<input type=""submit"" id=""go_button"" value=""検索""></form>"
    End Function

    ''' <summary>One page of the products whose title holds every word of the keyword.</summary>
    Private Function Results(keyword As String, page As String) As String
        Dim words = keyword.Split(New Char() {" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim found = products.Where(Function(p) words.All(Function(w) p(1).IndexOf(w, StringComparison.OrdinalIgnoreCase) >= 0)).ToList()
        If words.Length = 0 OrElse found.Count = 0 Then Return "<p>完全に一致する結果がありませんでした。</p>"
        Dim pageNumber = Integer.Parse(page)
        Dim html As New StringBuilder("<ul>")
        For Each product In found.Skip((pageNumber - 1) * PerPage).Take(PerPage)
            html.Append("<li>" + HttpUtility.HtmlEncode(product(1)) + " <a href=""get-html.html?asin=" + product(0) + """>リンク作成</a></li>")
        Next
        html.Append("</ul>")
        If pageNumber * PerPage < found.Count Then
            html.Append("<a href=""main.html?__mk_ja_JP=" + HttpUtility.UrlEncode("カタカナ") + "&amp;fieldKeywords=" +
                        HttpUtility.UrlEncode(keyword) + "&amp;page=" + CStr(pageNumber + 1) + """>次へ</a>")
        End If
        Return html.ToString()
    End Function

    Private Sub Page(response As HttpListenerResponse, title As String, body As String)
        Dim bytes = Encoding.UTF8.GetBytes("<html><head><meta charset=""utf-8""><title>" + title + "</title></head><body>" + body + "</body></html>")
        response.ContentType = "text/html; charset=utf-8"
        response.OutputStream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Sub Redirect(response As HttpListenerResponse, location As String)
        response.StatusCode = 302
        response.Headers.Add("Location", location)
    End Sub
End Module

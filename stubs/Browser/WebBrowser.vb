' Stand-in for the WebBrowser control and its Internet Explorer engine, which Mono lacks: it loads
' pages over HTTP with its own cookies, follows redirects, keeps a history for GoBack and raises
' DocumentCompleted from the message loop. It shows the address and title of the page in place
' of rendering it. When the environment variable WEBBROWSER_SERVER is set (such as
' http://127.0.0.1:8080/), every request goes to that server instead of the host in the address,
' while the document keeps its own address.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms

Public Class WebBrowser
    Inherits Label

    Private Const ErrorPage As String = "<html><head><title>このページは表示できません</title></head><body>このページは表示できません</body></html>"

    Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler
    Public Property ScriptErrorsSuppressed As Boolean
    Public ReadOnly Property Document As mshtml.HTMLDocument

    Private ReadOnly cookies As New CookieContainer()
    Private ReadOnly history As New List(Of Uri)
    Private loadNumber As Integer = 0

    Public Sub Navigate(url As Uri)
        Load(url, Nothing)
    End Sub

    Public Sub GoBack()
        If history.Count > 1 Then
            history.RemoveAt(history.Count - 1)
            Load(history(history.Count - 1), Nothing, False)
        End If
    End Sub

    ''' <summary>Drops the page that is loading, if any: it will not replace the document.</summary>
    Public Sub [Stop]()
        Interlocked.Increment(loadNumber)
    End Sub

    Friend Sub Load(url As Uri, postData As String, Optional isNewPage As Boolean = True)
        Dim number = Interlocked.Increment(loadNumber)
        ThreadPool.QueueUserWorkItem(
            Sub()
                Dim html As String
                Try
                    html = Fetch(url, postData)
                Catch ex As Exception
                    html = ErrorPage
                End Try
                Try
                    BeginInvoke(New MethodInvoker(Sub() Completed(number, url, html, isNewPage)))
                Catch ex As Exception
                End Try
            End Sub)
    End Sub

    Private Sub Completed(number As Integer, url As Uri, html As String, isNewPage As Boolean)
        If number <> loadNumber OrElse IsDisposed Then Return
        _Document = New mshtml.HTMLDocument(html, url.AbsoluteUri, Me)
        If isNewPage Then history.Add(url)
        Text = url.AbsoluteUri + vbCrLf + _Document.title
        RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(url))
    End Sub

    ''' <summary>Loads the page, following redirects; url ends as the address of the page that came.</summary>
    Private Function Fetch(ByRef url As Uri, postData As String) As String
        For redirects = 1 To 20
            Dim server = Environment.GetEnvironmentVariable("WEBBROWSER_SERVER")
            Dim request = CType(WebRequest.Create(If(String.IsNullOrEmpty(server), url, New Uri(New Uri(server), url.PathAndQuery))), HttpWebRequest)
            request.AllowAutoRedirect = False
            request.Headers.Add(HttpRequestHeader.Cookie, cookies.GetCookieHeader(url))
            If postData IsNot Nothing Then
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                Dim body = Encoding.UTF8.GetBytes(postData)
                Using stream = request.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
            End If
            Using response = CType(request.GetResponse(), HttpWebResponse)
                If response.Headers("Set-Cookie") IsNot Nothing Then cookies.SetCookies(url, response.Headers("Set-Cookie"))
                If CInt(response.StatusCode) >= 300 AndAlso CInt(response.StatusCode) < 400 Then
                    url = New Uri(url, response.Headers("Location"))
                    postData = Nothing
                    Continue For
                End If
                Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                    Return reader.ReadToEnd()
                End Using
            End Using
        Next
        Throw New WebException("Too many redirects: " + url.AbsoluteUri)
    End Function
End Class

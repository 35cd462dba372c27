' These tests drive the main form end to end against the site and FTP servers. Each test writes
' input files and settings, starts a run with 実行/再開 (or launches the program with /auto), and
' pumps the UI until the form disposes itself. It then checks the uploaded pages under the FTP
' root and the program's text lists. The constructor starts Servers, so the servers are up before
' any form opens.
Imports System.Diagnostics
Imports MySettings = WebSiteAutoGenToolForAmazon.My.MySettings

''' <summary>The run (実行/再開) against the site stand-in and pyftpdlib, and the rules it rests on.</summary>
Public Class RunTests
    Inherits FormTest

    ''' <summary>
    ''' The message that ends a normal run; the first test asserts it is the only entry in Messages.
    ''' </summary>
    Private Const TrialEnd As String = "試用版の使用回数制限に達しました。処理を終了します。"

    Public Sub New()
        Servers.Start()
    End Sub

    ''' <summary>Presses 実行/再開 and waits until the run closes the window.</summary>
    Private Function RunToEnd() As Form1
        Dim form = OpenForm1()
        form.Button1.PerformClick()
        ' A run that never closes the window fails here after 90 seconds instead of hanging the
        ' test.
        Assert.True(Pump(Function() form.IsDisposed, 90), "the run did not end")
        Return form
    End Function

    Private Shared Function Page(folder As String, name As String) As String
        Dim fullPath = Path.Combine(Servers.FtpRoot, folder, name)
        ' Pages are read as SJIS so Japanese text matches the literals, and a missing file gives
        ' Nothing, which lets tests assert that no upload took place.
        Return If(File.Exists(fullPath), File.ReadAllText(fullPath, SJIS), Nothing)
    End Function

    Private Shared Function Count(text As String, part As String) As Integer
        ' Removing every occurrence and dividing the lost length by the fragment length gives the
        ' count. For example, 30 characters holding a 5-character fragment twice leave 20, and
        ' (30-20)\5 = 2. An empty part would divide by zero.
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    <Fact>
    Public Sub RunUploadsPagedLinkTagsAndRecordsTheKeyword()
        WriteText("Amazon\ftp.txt", Servers.FtpLine("run"))
        ' The asserted counts 4, 4 and 2 mean ten links split four per page, so a fourth page must
        ' not exist.
        MySettings.Default.PagingTarget = 4
        RunToEnd()
        Dim pages = {Page("run", "index.html"), Page("run", "index2.html"), Page("run", "index3.html")}
        Assert.Equal({4, 4, 2}, pages.Select(Function(p) Count(p, "?tag=associate-22"">")))
        Assert.Contains("<a href=""https://www.amazon.co.jp/dp/B000000001/?tag=associate-22"">コーヒー豆 ブラジル 500g</a>", pages(0))
        ' The first page links only forward, the middle page both ways, and the last only back,
        ' followed by a full-width space.
        Assert.Contains("<p><a href=""index2.html"">次へ</a></p>", pages(0))
        Assert.Contains("<p><a href=""index.html"">前へ</a>　<a href=""index3.html"">次へ</a></p>", pages(1))
        Assert.Contains("<p><a href=""index2.html"">前へ</a>　</p>", pages(2))
        Assert.Null(Page("run", "index4.html"))
        Assert.Equal("コーヒー,http://www.example.com/run/" + vbCrLf, ReadText("RegistList.txt"))
        Assert.Equal("コーヒー" + vbCrLf, ReadText("pastKeywordList.txt"))
        Assert.Equal({TrialEnd}, Messages)
        ' The Temp folder must be emptied once the run ends.
        Assert.Empty(Directory.GetFiles(Path.Combine(Folder, "Temp")))
    End Sub

    <Fact>
    Public Sub KeywordWithoutMatchMovesOn()
        WriteText("Amazon\Keyword.txt", "ジュース" + vbCrLf + "コーヒー")
        ' The unmatched first keyword still uses up the first FTP line, so only the second
        ' destination gets a page.
        WriteText("Amazon\ftp.txt", Servers.FtpLine("nomatch1") + vbCrLf + Servers.FtpLine("nomatch2"))
        RunToEnd()
        Assert.Null(Page("nomatch1", "index.html"))
        Assert.NotNull(Page("nomatch2", "index.html"))
        Assert.Equal("コーヒー,http://www.example.com/nomatch2/" + vbCrLf, ReadText("RegistList.txt"))
    End Sub

    <Fact>
    Public Sub UniqueSkipsADoneKeywordAndDeleteDropsIt()
        WriteText("pastKeywordList.txt", "コーヒー" + vbCrLf)
        WriteText("Amazon\Keyword.txt", "コーヒー" + vbCrLf + "紅茶")
        WriteText("Amazon\ftp.txt", Servers.FtpLine("unique1") + vbCrLf + Servers.FtpLine("unique2"))
        ' コーヒー is already in the past list, so it is skipped and nothing reaches unique1. Delete
        ' also removes it from Keyword.txt, while 紅茶 is uploaded and added to the past list.
        MySettings.Default.IsUnique = True
        MySettings.Default.IsDeleteKeyword = True
        RunToEnd()
        Assert.Null(Page("unique1", "index.html"))
        Assert.Contains("紅茶", Page("unique2", "index.html"))
        Assert.Equal("紅茶", ReadText("Amazon\Keyword.txt"))
        Assert.Equal("コーヒー" + vbCrLf + "紅茶" + vbCrLf, ReadText("pastKeywordList.txt"))
    End Sub

    <Fact>
    Public Sub NumberedDirectoriesTakeTheNextOrTheLowestFreeNumber()
        WriteText("Amazon\ftp.txt", Servers.FtpLine("numbered"))
        ' The stored index 2 makes the next directory 3, and the file is rewritten to 3.
        WriteText("ftpDirectoryIndex.txt", "2")
        MySettings.Default.IsMakeFTPDir = True
        RunToEnd()
        Assert.NotNull(Page("numbered", "3/index.html"))
        Assert.Equal("3", ReadText("ftpDirectoryIndex.txt"))
        Assert.Equal("コーヒー,http://www.example.com/numbered/3/" + vbCrLf, ReadText("RegistList.txt"))

        ' The results are discarded; the calls set up 1 and 3 under search, so the lowest free
        ' number is 2.
        Servers.FtpLine("search/1")
        Servers.FtpLine("search/3")
        WriteText("Amazon\ftp.txt", Servers.FtpLine("search"))
        MySettings.Default.IsMakeFTPDirSearch = True
        RunToEnd()
        Assert.NotNull(Page("search", "2/index.html"))

        ' With no FTP server the run goes on after the first number; a server started on the port
        ' later ends the old loop over every number, so that the fault shows as a failure.
        Dim port = Servers.FreePort()
        WriteText("Amazon\ftp.txt", Servers.FtpLine("late", port))
        Dim late As Process = Nothing
        ' The timer fires once after 20 seconds (Infinite disables repeats) and starts an FTP
        ' server on the port.
        Using timer As New Threading.Timer(Sub(state) late = Servers.FtpServer(port), Nothing, 20000, Threading.Timeout.Infinite)
            RunToEnd()
        End Using
        ' Late is Nothing if the timer never fired.
        late?.Kill()
        Assert.Equal("1", ReadText("ftpDirectoryIndex.txt"))
    End Sub

    <Fact>
    Public Sub EndOfListStartsProcessEndExeAndCloses()
        Dim marker = Path.Combine(Servers.FtpRoot, "ended")
        Dim script = Path.Combine(Servers.FtpRoot, "end.sh")
        File.WriteAllText(script, "#!/bin/sh" + vbLf + "touch " + marker + vbLf)
        ' The script must be executable to be started as ProcessEndExe; its only effect is
        ' creating the marker.
        Process.Start("chmod", "+x " + script).WaitForExit()
        WriteText("Amazon\Keyword.txt", "ジュース")
        MySettings.Default.ProcessEndExe = script
        MySettings.Default.ShowProcessEndMessage = True
        RunToEnd()
        Assert.Equal({"処理が終了しました。"}, Messages)
        Assert.True(Pump(Function() File.Exists(marker), 5))
    End Sub

    <Fact>
    Public Sub WrongPasswordNeverGetsPastSignIn()
        WriteText("Amazon\loginData.txt", "associate-22,wrong")
        WriteText("Amazon\ftp.txt", Servers.FtpLine("wrong"))
        Dim form = OpenForm1()
        form.Button1.PerformClick()
        ' The condition is never true, so this simply lets the run work for 8 seconds.
        Pump(Function() False, 8)
        Assert.Equal("https://affiliate.amazon.co.jp/", form.WebBrowser1.Document.url)
        Assert.Null(Page("wrong", "index.html"))
    End Sub

    <Fact>
    Public Sub PauseStopsTheRunAndRunResumesIt()
        ' The saved position (after the first keyword) is where the run starts and resumes.
        WriteText("Amazon\Keyword.txt", "コーヒー" + vbCrLf + "紅茶")
        WriteText("Amazon\ftp.txt", Servers.FtpLine("done") + vbCrLf + Servers.FtpLine("pause"))
        MySettings.Default.currentIndex = 0
        Dim form = OpenForm1()
        form.Button1.PerformClick()
        ' The test pauses only once a page has loaded, so there is a document to compare.
        Assert.True(Pump(Function() form.WebBrowser1.Document IsNot Nothing, 10))
        form.Button2.PerformClick()
        Dim pausedAt = form.WebBrowser1.Document
        Pump(Function() False, 7)
        ' The same document object after 7 seconds shows that no navigation happened while paused.
        Assert.Same(pausedAt, form.WebBrowser1.Document)
        Assert.Null(Page("pause", "index.html"))
        form.Button1.PerformClick()
        Assert.True(Pump(Function() form.IsDisposed, 90))
        Assert.Contains("紅茶", Page("pause", "index.html"))
        ' The run starts after the first keyword, so done stays empty.
        Assert.Null(Page("done", "index.html"))
    End Sub

    <Fact>
    Public Sub AutoArgumentStartsTheRun()
        WriteText("Amazon\ftp.txt", Servers.FtpLine("auto"))
        Dim home = Path.Combine(Servers.FtpRoot, "home")
        Dim start As New ProcessStartInfo("mono", "WebSiteAutoGenToolForAmazon.exe /auto") With {.UseShellExecute = False, .WorkingDirectory = Folder}
        ' HOME and the XDG folders point into the FTP root, so the separate process keeps its user
        ' settings there.
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables("XDG_CONFIG_HOME") = home
        start.EnvironmentVariables("XDG_DATA_HOME") = home
        Using program = Process.Start(start)
            Try
                Assert.True(Pump(Function() ReadText("RegistList.txt").Contains("コーヒー"), 60))
            Finally
                ' Killed in Finally because the program may still be running when the keyword
                ' appears, or when the wait fails.
                program.Kill()
            End Try
        End Using
        Assert.NotNull(Page("auto", "index.html"))
    End Sub
End Class

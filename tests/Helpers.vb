Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports MySettings = WebSiteAutoGenToolForAmazon.My.MySettings

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: AssemblyFixture(GetType(Servers))>

''' <summary>
''' Each test starts from default settings and fresh files in the program folder (the test
''' folder), drives Form1 in this thread's message loop, and ends with every form closed and the
''' timers and browser of each Form1 stopped (a tick re-arms Timer1 after the run has closed its
''' window). Message boxes are answered and their text kept; a dialog is handed to Dialog.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected Shared ReadOnly Folder As String = Application.StartupPath
    Protected Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Protected ReadOnly Messages As New List(Of String)
    Private Shared ReadOnly opened As New List(Of Form1)
    Protected Dialog As Action(Of Form)
    Private ReadOnly answerer As New Timer With {.Interval = 50}

    Protected Sub New()
        Environment.CurrentDirectory = Folder
        MySettings.Default.Reset()
        For Each name In {"pastKeywordList.txt", "RegistList.txt", "ftpDirectoryIndex.txt", "error.log", "Amazon\loginData.txt"}
            File.Delete(Path.Combine(Folder, name))
        Next
        Directory.CreateDirectory(Path.Combine(Folder, "Temp"))
        WriteText("Amazon\Keyword.txt", "コーヒー")
        WriteText("Amazon\loginData.txt", "associate-22,password")
        AddHandler answerer.Tick, AddressOf Answer
        answerer.Start()
    End Sub

    Protected Shared Sub WriteText(name As String, text As String)
        File.WriteAllText(Path.Combine(Folder, name), text, SJIS)
    End Sub

    Protected Shared Function ReadText(name As String) As String
        Dim fullPath = Path.Combine(Folder, name)
        Return If(File.Exists(fullPath), File.ReadAllText(fullPath, SJIS), "")
    End Function

    Protected Shared Function OpenForm1() As Form1
        Dim form As New Form1()
        opened.Add(form)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Runs the message loop until done is True or the time is up; returns done.</summary>
    Protected Shared Function Pump(done As Func(Of Boolean), seconds As Double) As Boolean
        Dim watch = Stopwatch.StartNew()
        While Not done() AndAlso watch.Elapsed.TotalSeconds < seconds
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return done()
    End Function

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each open In Application.OpenForms.Cast(Of Form)().ToList()
            If open.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open)))
                open.Close()
            ElseIf open.Modal AndAlso open.Visible AndAlso Dialog IsNot Nothing Then
                Dim handler = Dialog
                Dialog = Nothing
                handler(open)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerer.Dispose()
        For Each open In Application.OpenForms.Cast(Of Form)().ToList()
            open.Close()
        Next
        For Each form In opened
            form.WebBrowser1.Stop()
            form.Timer1.Enabled = False
            form.Timer2.Enabled = False
        Next
        opened.Clear()
        Application.DoEvents()
    End Sub
End Class

''' <summary>The site stand-in and pyftpdlib, started once for the test run on free local ports
''' and stopped when it ends.</summary>
Public NotInheritable Class Servers
    Implements IDisposable

    Public Shared FtpRoot As String
    Private Shared ftpPort As Integer
    Private Shared ReadOnly processes As New List(Of Process)

    Public Shared Sub Start()
        If processes.Count > 0 Then Return
        Dim sitePort = FreePort()
        ftpPort = FreePort()
        FtpRoot = Path.Combine(Path.GetTempPath(), "ftp-" + Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(FtpRoot)
        processes.Add(Quiet("mono " + Path.Combine(Application.StartupPath, "Site.exe") + $" {sitePort} associate-22 password"))
        processes.Add(FtpServer(ftpPort))
        Environment.SetEnvironmentVariable("WEBBROWSER_SERVER", $"http://127.0.0.1:{sitePort}/")
        For Each port In {sitePort, ftpPort}
            Dim watch = Stopwatch.StartNew()
            While Not Listening(port) AndAlso watch.Elapsed.TotalSeconds < 20
                Threading.Thread.Sleep(100)
            End While
        Next
    End Sub

    ''' <summary>An ftp.txt line for a folder of the FTP server (or of one on another port),
    ''' which it creates.</summary>
    Public Shared Function FtpLine(folder As String, Optional port As Integer = 0) As String
        Directory.CreateDirectory(Path.Combine(FtpRoot, folder))
        Return $"amazon,amazon,127.0.0.1:{If(port = 0, ftpPort, port)}/{folder},www.example.com/{folder}"
    End Function

    ''' <summary>pyftpdlib on a port, serving FtpRoot to amazon / amazon.</summary>
    Public Shared Function FtpServer(port As Integer) As Process
        Return Quiet($"/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p {port} -w -d {FtpRoot} -u amazon -P amazon")
    End Function

    Private Shared Function Quiet(command As String) As Process
        Return Process.Start(New ProcessStartInfo("/bin/sh", "-c 'exec " + command + " >/dev/null 2>&1'") With {.UseShellExecute = False})
    End Function

    Public Shared Function FreePort() As Integer
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function

    Private Shared Function Listening(port As Integer) As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        processes.ForEach(Sub(p) p.Kill())
        If FtpRoot IsNot Nothing Then Directory.Delete(FtpRoot, True)
    End Sub
End Class

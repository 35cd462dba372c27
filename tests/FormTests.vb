' Exercises Form1 through the FormTest base: each test opens a fresh Form1, clicks its buttons,
' and inspects the results in settings, dialogs, the program folder's files and the browser. Modal
' dialogs are handled by setting Dialog before the click that opens them. The base answerer timer
' hands the open dialog to that handler once. Saved settings are checked with Reload, which
' discards unsaved in-memory changes.
Imports MySettings = WebSiteAutoGenToolForAmazon.My.MySettings
Imports Resources = WebSiteAutoGenToolForAmazon.My.Resources.Resources

''' <summary>Start, settings, help, closing, and a run that stops on a missing file.</summary>
Public Class FormTests
    Inherits FormTest

    <Fact>
    Public Sub StartShowsTrialCaptionAndRunButton()
        Dim form = OpenForm1()
        Assert.Equal("WebSiteAutoGenToolForAmazon【試用版】", form.Text)
        Assert.True(form.Button1.Enabled)
        Assert.False(form.Button2.Enabled)
    End Sub

    <Fact>
    Public Sub SettingsDialogShowsSavesOnOkAndNotOnCancel()
        ' These non-default values are saved so the dialog has something to show and so Reload
        ' later brings them back.
        MySettings.Default.IsUnique = True
        MySettings.Default.GetTarget = 50
        MySettings.Default.PagingTarget = 20
        MySettings.Default.ProcessEndExe = "end.sh"
        MySettings.Default.currentIndex = 5
        MySettings.Default.Save()
        Dim form = OpenForm1()
        Dim shown As Form2 = Nothing
        ' The handler is called by the answerer timer while Form2 is shown modally, and it is
        ' cleared before the call, so it runs for this dialog only.
        Dialog = Sub(d)
                     shown = CType(d, Form2)
                     Assert.True(shown.CheckBox7.Checked AndAlso shown.btnAll_50.Checked AndAlso shown.btnPage_20.Checked)
                     Assert.Equal("end.sh", shown.TextBox1.Text)
                     shown.CheckBox3.Checked = True
                     shown.btnAll_200.Checked = True
                     ' Button1 must store the changes: after Reload, CheckBox3 reads back as
                     ' IsMakeFTPDir and btnAll_200 reads back as a GetTarget of 200.
                     shown.Button1.PerformClick()
                 End Sub
        form.Button3.PerformClick()
        Assert.NotNull(shown)
        MySettings.Default.Reload()
        Assert.True(MySettings.Default.IsMakeFTPDir)
        Assert.Equal(200, MySettings.Default.GetTarget)

        ' In this round Form2's Button3 sets currentIndex to -1 in memory, and Button2 closes the
        ' dialog without saving. Reload therefore restores IsUnique True and currentIndex 5.
        Dialog = Sub(d)
                     CType(d, Form2).CheckBox7.Checked = False
                     CType(d, Form2).Button3.PerformClick()
                     CType(d, Form2).Button2.PerformClick()
                 End Sub
        form.Button3.PerformClick()
        Assert.Equal(-1L, MySettings.Default.currentIndex)
        MySettings.Default.Reload()
        Assert.True(MySettings.Default.IsUnique)
        Assert.Equal(5L, MySettings.Default.currentIndex)
    End Sub

    <Fact>
    Public Sub HelpShowsReadMe()
        Dim form = OpenForm1()
        Dim text As String = Nothing
        Dialog = Sub(d)
                     text = d.Controls(0).Text
                     d.Close()
                 End Sub
        form.Button4.PerformClick()
        Assert.Contains("実行/再開", text)
        ' Line endings are compared as LF because FormHelp rewrites every line end in the ReadMe
        ' as CRLF.
        Assert.Equal(Resources.ReadMe.Replace(vbCrLf, vbLf), text.Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub ClosingWritesTheLists()
        Dim form = OpenForm1()
        form.Close()
        Assert.True(File.Exists(Path.Combine(Folder, "pastKeywordList.txt")))
        Assert.True(File.Exists(Path.Combine(Folder, "RegistList.txt")))
        ' The constructor deleted ftpDirectoryIndex.txt, so closing writes the starting index, 0.
        Assert.Equal("0", ReadText("ftpDirectoryIndex.txt"))
    End Sub

    <Fact>
    Public Sub RunWithoutLoginDataLogsAndRequestsNoPage()
        ' The constructor wrote loginData.txt, so deleting it here makes the run fail. The failure
        ' lands in error.log as an IndexOutOfRangeException. The always-false condition pumps
        ' messages for a full second, and a null Document shows that no page load ever completed.
        File.Delete(Path.Combine(Folder, "Amazon\loginData.txt"))
        Dim form = OpenForm1()
        form.Button1.PerformClick()
        Pump(Function() False, 1)
        Assert.Contains("IndexOutOfRangeException", ReadText("error.log"))
        Assert.Null(form.WebBrowser1.Document)
    End Sub
End Class

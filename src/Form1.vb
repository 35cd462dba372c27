' Drives an embedded WebBrowser through an affiliate site one keyword at a time. It signs in,
' searches each keyword and opens each result's link-HTML page to collect the generated tag, then
' renders the collected tags into paged HTML files from templates and uploads them over FTP.
' Control is event-driven: DoUrl navigates and arms Timer1, DocumentCompleted arms Timer2, and
' either tick calls DoPage, which branches on the loaded URL and clicks or navigates to reach the
' next page. Progress lives in shared fields, mainly currentIndex into keywordList,
' parentLinkIndex among result links, and the per-keyword link lists. DoProcess runs ReadUserInfo
' before DoNextKeyword, and WriteUserInfo persists progress files after each keyword and on close.
Imports System.Windows.Forms
Imports System.Net
Imports System.IO
Imports mshtml
Imports OWCommon

Public Class Form1
    ''' <summary>認証キー</summary>
    Private Const KEY_VALUE As String = "Enter_Key61p"
    Private Const IS_SIYOU As Boolean = True

    Private PRODUCT_NAME As String = Application.ProductName
    ''' <summary>
    ''' Title pattern filled with the 1-based keyword number and the keyword count, e.g. "[ 3/120
    ''' ]". Form1_Load rebuilds it from the form's text after initialization, so whatever that text
    ''' holds stays in every counter update, and the marker checks in DoPage read that title.
    ''' </summary>
    Private ME_TEXT As String = PRODUCT_NAME + " [ {0}/{1} ]"

    ''' <summary>
    ''' Number of entries read from the keyword file. It is used only in the title counter.
    ''' </summary>
    Private maxCount As Long = 0
    ''' <summary>
    ''' Zero-based index of the keyword being processed; -1 means no keyword has started. Values
    ''' below -1 read from settings are raised to -1.
    ''' </summary>
    Private currentIndex As Long = -1
    ''' <summary>
    ''' Lines of the keyword file. Entries skipped as duplicates are set to "" in place, so
    ''' in-memory indexes never shift during a run.
    ''' </summary>
    Private keywordList As String()
    ''' <summary>
    ''' Comma-separated FTP lines: field 0 user, 1 password, 2 FTP host and path, 3 text that
    ''' replaces field 2 to form the public URL. DoFTP reads either the first line or the line at
    ''' currentIndex.
    ''' </summary>
    Private ftpList As String()
    ''' <summary>
    ''' Set when a keyword starts. DoPage navigates here to restart the sign-in sequence whenever a
    ''' page lacks an expected field.
    ''' </summary>
    Private signOutUrl As String = ""
    Private loginId As String = ""
    Private loginPass As String = ""
    ''' <summary>
    ''' Filled in parallel with linkItemList, each entry the same tag text. New lists are made for
    ''' every keyword.
    ''' </summary>
    Private linkTitleList As New ArrayList
    Private linkItemList As New ArrayList
    ''' <summary>
    ''' Completed keywords, each followed by CRLF. The duplicate check splits this on CR and trims
    ''' each piece, which removes the leftover LF.
    ''' </summary>
    Private pastKeywordList As String = ""
    ''' <summary>
    ''' One "keyword,public URL" line per keyword that uploaded at least one item. It is written to
    ''' RegistList.txt.
    ''' </summary>
    Private registList As String = ""

    ''' <summary>
    ''' Number used as the remote directory name when IsMakeFTPDir is on. It is saved to
    ''' ftpDirectoryIndex.txt between runs.
    ''' </summary>
    Private ftpDirectoryIndex As Integer = 0
    ''' <summary>
    ''' Count of anchors on the results page already passed over. Each return to the page resumes
    ''' the scan after the last link clicked.
    ''' </summary>
    Private parentLinkIndex As Integer = 0

    ''' <summary>
    ''' Page template with %ASP%, %KEYWORD%, %ITEM% and %PAGING% placeholders. templateItem holds
    ''' %ITEM_TITLE% and %ITEM_URL% and is repeated once per item.
    ''' </summary>
    Private templateBody As String = ""
    Private templateItem As String = ""

    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Disables Button1 and starts the run. DoNextKeyword and DoPage stop as soon as Button1 is
        ' enabled again.
        OnOff(True)
    End Sub

    Private Sub Button2_Click_1(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Re-enables Button1, which makes the next DoPage or DoNextKeyword call return without
        ' acting.
        OnOff(False)
    End Sub

    Private Sub Form1_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the panel's bottom a fixed 65 pixels above the form's bottom edge.
        Panel1.Height = Me.Height - 65
    End Sub

    ''' <summary>
    ''' Reloads every input file on each start, so edits made between runs take effect. It must run
    ''' before the first keyword step because it sets keywordList and the starting index.
    ''' </summary>
    Private Sub ReadUserInfo()
        If My.Settings.IsDeleteKeyword = False Then
            ' The saved position is restored only when the keyword file is not rewritten, because
            ' the rewrite drops blank lines and shifts every later keyword up. Otherwise the run
            ' starts again from StartCount.
            currentIndex = My.Settings.currentIndex
            If currentIndex < -1 Then
                currentIndex = -1
            End If
        Else
            currentIndex = -1
        End If
        If String.IsNullOrEmpty(My.Settings.KeywordFilePath) Then
            My.Settings.KeywordFilePath = Application.StartupPath + "\Amazon\Keyword.txt"
            My.Settings.Save()
        End If

        ' maxCount comes from the same array, so the counter's total includes blank lines.
        FileUtil.ReadFileByFullPath(keywordList, My.Settings.KeywordFilePath)
        maxCount = keywordList.GetLongLength(0)

        ' Only the first line of loginData.txt is used, as "id,password". RemoveEmptyEntries drops
        ' empty fields, e.g. "abc,,xyz" still gives id "abc" and password "xyz".
        Dim loginDataArr As String() = {}
        FileUtil.ReadFile(loginDataArr, "Amazon\loginData.txt")
        Dim loginData As String = loginDataArr(0).Trim
        Dim loginDataList As String() = loginData.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

        loginId = loginDataList(0)
        loginPass = loginDataList(1)
        FileUtil.ReadFile(ftpList, "Amazon\ftp.txt")

        FileUtil.ReadFile(templateBody, "template_body.txt")
        FileUtil.ReadFile(templateItem, "template_item.txt")

        FileUtil.ReadFile(pastKeywordList, "pastKeywordList.txt")

        ' When searching for a free directory, numbering restarts from 1 each run. Otherwise the
        ' saved number is read back.
        If My.Settings.IsMakeFTPDirSearch = True Then
            ftpDirectoryIndex = 1
        Else
            ' The current index is turned into text so ReadFile can replace it with the file's
            ' content. CInt converts it back.
            Dim ftpDirectoryIndexStr As String = ftpDirectoryIndex

            FileUtil.ReadFile(ftpDirectoryIndexStr, "ftpDirectoryIndex.txt")
            ftpDirectoryIndex = CInt(ftpDirectoryIndexStr)
        End If
    End Sub

    ''' <summary>
    ''' Persists progress: an optional rewrite of the keyword file, plus the completed keywords, the
    ''' registration lines and the directory number. DoFTP calls it after each keyword, the
    ''' duplicate check after each skip, and FormClosing on exit.
    ''' </summary>
    Private Sub WriteUserInfo()
        Try
            If My.Settings.IsDeleteKeyword = True Then
                Try
                    If keywordList IsNot Nothing Then
                        Dim tempKeyword As String

                        ' Joining turns blanked entries into empty lines. The loop repeats because
                        ' one Replace pass leaves a double break behind, e.g. "a", "", "", "b"
                        ' gives three breaks, one pass leaves two, and the second pass leaves one.
                        tempKeyword = String.Join(vbNewLine, keywordList)
                        While (True)
                            If tempKeyword.IndexOf(vbNewLine + vbNewLine) = -1 Then
                                Exit While
                            End If
                            tempKeyword = tempKeyword.Replace(vbNewLine + vbNewLine, vbNewLine)
                        End While
                        If String.IsNullOrEmpty(My.Settings.KeywordFilePath) Then
                            My.Settings.KeywordFilePath = Application.StartupPath + "\Amazon\Keyword.txt"
                            My.Settings.Save()
                        End If
                        ' Trim removes the break left at either end when the first or last keyword
                        ' was blanked.
                        FileUtil.WriteFileByFullPath(tempKeyword.Trim, My.Settings.KeywordFilePath)
                    End If
                Catch ex As Exception
                    DebugUtil.CatchException(ex, False)
                End Try
            End If
            ' These three files are written whether or not the keyword file is rewritten.
            FileUtil.WriteFile(pastKeywordList, "pastKeywordList.txt")
            FileUtil.WriteFile(registList, "RegistList.txt")
            FileUtil.WriteFile(CStr(ftpDirectoryIndex), "ftpDirectoryIndex.txt")
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' If the key check fails, loading stops here, leaving the buttons in their designer
            ' state and no timers configured.
            Call MainClass.Initialize(Me, My.Forms.Form2, My.Resources.ReadMe, My.Settings)
            If NinsyouUtil.InitNinsyou(KEY_VALUE, True, &H12A00L) = False Then
                Exit Sub
            End If

            MainUtil.GetCommandLineArgs(My.Application.CommandLineArgs)

            ME_TEXT = Me.Text + " [ {0}/{1} ]"

            Call OnOff(False)
            ' Timer1 is the fallback when a page never completes: 5000 ms plus the configured
            ' extra, e.g. a setting of 3000 gives 8 seconds.
            Timer1.Interval = 5000 + My.Settings.DocumentReadTimer
            ' Script error dialogs are suppressed so an unattended run is not held up waiting on a
            ' dialog.
            WebBrowser1.ScriptErrorsSuppressed = True

            My.Settings.DebugMode = True
            Me.Height = Me.Height + 50
            ' When started in auto mode, the run begins at once without a click.
            If MainUtil.IsAutoKidou() Then
                OnOff(True)
            End If
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

    Private Sub Form1_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Me.Button1.Focus()
    End Sub

    Private Sub Form1_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Saves progress files first, then settings, including the saved keyword position.
            WriteUserInfo()
            My.Settings.Save()
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

    Private Sub OnOff(flg As Boolean)
        Try
            If flg = True Then
                Me.Button1.Enabled = False
                Me.Button2.Enabled = True
                Call DoProcess()
            Else
                Me.Button1.Enabled = True
                Me.Button2.Enabled = False
            End If
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' ReadUserInfo has to come first, since DoNextKeyword reads keywordList and currentIndex.
    ''' </summary>
    Private Sub DoProcess()
        Call ReadUserInfo()
        Call DoNextKeyword()
    End Sub

    ''' <summary>
    ''' Begins or resumes a keyword by navigating to the sign-out URL. DoPage then signs in, reaches
    ''' the link builder and advances to the next keyword there.
    ''' </summary>
    Private Sub DoNextKeyword()
        Try
            If Me.Button1.Enabled = True Then
                Exit Sub
            End If
            ' StartCount is 1-based and the keyword step adds one before reading, so subtracting 2
            ' leaves the index just before the first keyword. For example, StartCount 1 gives -1,
            ' and the first keyword read is index 0. A position past it (restored, or reached
            ' before a failed step) is kept, so the run goes on from there.
            currentIndex = Math.Max(currentIndex, My.Settings.StartCount - 2)
            ' A full collection runs before each keyword, releasing browser COM objects left from
            ' the previous pages.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            ' When currentIndex is the last index, this still navigates. The keyword loop in
            ' DoPage then finds the list exhausted and runs the finishing steps.
            If keywordList.Length > currentIndex Then
                Me.Text = String.Format(ME_TEXT, currentIndex + 1, maxCount)

                '１行実行/再開
                If NinsyouUtil.Ninsyou5(currentIndex) = False Then
                    Exit Sub
                End If

                signOutUrl = "http://affiliate.amazon.co.jp/gp/flex/associates/sign-out.html?ie=UTF8&action=sign-out"
                Call DoUrl(signOutUrl)
            Else
                ' Finishing steps: stop both timers, clear the saved position, record the tool
                ' state, optionally announce the end and close.
                Me.Timer1.Enabled = False
                Me.Timer2.Enabled = False
                My.Settings.currentIndex = -1
                My.Settings.Save()
                ToolListUtil.WriteToolListFilePath(False)
                If My.Settings.ShowProcessEndMessage = True Then
                    MessageBox.Show("処理が終了しました。")
                End If
                Me.Close()
            End If

        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
            ' Any failure restarts the keyword step from the current position. The Button1 check
            ' at the top ends this once the run is stopped.
            Call DoNextKeyword()
        End Try
    End Sub

    ''' <summary>
    ''' Handles whichever page just loaded by matching its URL in order: sign-in page, network main,
    ''' results page with a query, link-builder page, then link-HTML page. The order matters because
    ''' the link-builder prefix also matches the results URLs, so that test must come after theirs.
    ''' </summary>
    Private Sub DoPage()
        Dim doc As mshtml.HTMLDocument = Nothing
        Dim theForm As HTMLFormElement = Nothing
        Dim elements As IHTMLElementCollection = Nothing
        Dim errorString As String = "このページは表示できません"

        Try
            If Me.Button1.Enabled = True Then
                Exit Sub
            End If

            doc = Me.WebBrowser1.Document.DomDocument
            Application.DoEvents()

            ' On the browser's error page, stepping the index back makes the keyword loop re-add
            ' one and search the same keyword again. For example, index 4 becomes 3, and after
            ' signing in again the loop moves it back to 4.
            If doc.title.Contains(errorString) = True Then
                '無限ロード
                currentIndex -= 1
                Call DoUrl(signOutUrl)
                Exit Sub
            End If

            ' The URL is read from the document, so the branch follows the page actually loaded,
            ' including after redirects.
            Dim url As String = doc.url

            Dim bodyText As String = ""
            If doc.body IsNot Nothing Then
                bodyText = doc.body.innerText
            End If

            If url.Equals("https://affiliate.amazon.co.jp/") OrElse url.StartsWith("https://affiliate.amazon.co.jp/gp/associates/join/landing") Then
                ' The sign-in button is found by its visible label, since the code does not look
                ' it up by id.
                'ログイン
                If HtmlUtil.SetHtmlTextArea(doc, "username", loginId) = False Then
                    Call DoUrl(signOutUrl)
                    Exit Sub
                End If
                If HtmlUtil.SetHtmlTextArea(doc, "password", loginPass) = False Then
                    Call DoUrl(signOutUrl)
                    Exit Sub
                End If
                elements = doc.getElementsByTagName("Input")
                ' Only the first input whose value matches the label is clicked. The next
                ' DocumentCompleted drives the following step.
                For Each btn As HTMLInputElement In elements
                    If btn.value = "サインイン" Then
                        btn.click()
                        Exit For
                    End If
                Next
                Application.DoEvents()
                Exit Sub
            ElseIf url.StartsWith("https://affiliate.amazon.co.jp/gp/associates/network/main.html") Then
                ' After sign-in lands on the network main page, the browser goes to the link
                ' builder, where the next keyword is entered.
                Call DoUrl("https://affiliate.amazon.co.jp/gp/associates/network/build-links/individual/main.html")
                Exit Sub
            ElseIf url.StartsWith("https://affiliate.amazon.co.jp/gp/associates/network/build-links/individual/main.html?__mk_ja_JP=") OrElse url.StartsWith("https://affiliate.amazon.co.jp/gp/associates/network/build-links/individual/main.html?ie=") Then
                'メイン画面

                If bodyText.Contains("完全に一致する結果がありませんでした") Then
                    Call DoUrl("https://affiliate.amazon.co.jp/gp/associates/network/build-links/individual/main.html")
                    Exit Sub
                End If

                ' cnt counts every anchor and parentLinkIndex advances once for each anchor past
                ' it, so links already passed are skipped on return. Example: parentLinkIndex 0
                ' and the first link-HTML link as the 5th anchor; the index becomes 5 and that
                ' link is clicked. The next scan starts at the 6th anchor.
                Dim cnt As Integer = 0
                elements = doc.getElementsByTagName("a")
                For Each element As HTMLAnchorElement In elements
                    cnt = cnt + 1
                    If cnt > parentLinkIndex Then
                        parentLinkIndex = parentLinkIndex + 1
                        If element.href IsNot Nothing AndAlso element.href.Contains("get-html.html?") Then
                            element.click()
                            Exit Sub
                        End If
                    End If
                Next

                ' When no link-HTML link is left on this page, the "next" link is followed and the
                ' anchor position resets for the new page.
                elements = doc.getElementsByTagName("a")
                For Each element As HTMLAnchorElement In elements
                    If element.innerText IsNot Nothing AndAlso element.innerText.StartsWith("次へ") Then
                        parentLinkIndex = 0
                        element.click()
                        Exit Sub
                    End If
                Next
                ' With neither kind of link, nothing navigates. The Finally re-enables Timer1, so
                ' DoPage runs again on the same page after the interval.
                Exit Sub
            ElseIf url.StartsWith("https://affiliate.amazon.co.jp/gp/associates/network/build-links/individual/main.html") Then
                'メイン画面
                'ここでキーワードをセットする
                Dim isTimer1 As Boolean = Timer1.Enabled
                Dim isTimer2 As Boolean = Timer2.Enabled

                ' Both timers stay stopped during the trial checks, because a message box keeps
                ' processing messages and a tick would otherwise run DoPage again underneath it.
                ' The previous timer states are put back once the checks pass.
                Me.Timer1.Enabled = False
                Me.Timer2.Enabled = False
                ' Both checks end the run when the title carries the marker: one once 9 links are
                ' held, the other past keyword index 9. Before closing, the links collected so far
                ' are uploaded.
                If linkItemList.Count >= 9 AndAlso Me.Text.Contains("【試用版】") Then
                    My.Settings.currentIndex = -1
                    My.Settings.Save()
                    DoFTP()
                    MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。")
                    Me.Close()
                    Exit Sub
                End If

                ' A failed check clears the saved position and stops without closing, leaving the
                ' timers off.
                If NinsyouUtil.Ninsyou5(currentIndex) = False Then
                    My.Settings.currentIndex = -1
                    My.Settings.Save()
                    Exit Sub
                End If
                If currentIndex > 9 AndAlso Me.Text.Contains("【試用版】") Then
                    My.Settings.currentIndex = -1
                    My.Settings.Save()
                    DoFTP()
                    MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。")
                    Me.Close()
                    Exit Sub
                End If
                Me.Timer1.Enabled = isTimer1
                Me.Timer2.Enabled = isTimer2

                Dim keyword As String
                While (True)
                    ' The index saved here is the one before the increment, so a restart reloads
                    ' it and the loop adds one again, redoing the keyword that was in progress.
                    ' Example: saving 3 and then working on 4; after a crash, 3 is restored and 4
                    ' is redone.
                    My.Settings.currentIndex = currentIndex
                    My.Settings.Save()

                    currentIndex = currentIndex + 1
                    ' Past the last keyword: run the optional end program, then the finishing
                    ' steps.
                    If keywordList.Length <= currentIndex Then
                        Me.Timer1.Enabled = False
                        If My.Settings.ProcessEndExe.Length > 0 Then
                            Try
                                System.Diagnostics.Process.Start(My.Settings.ProcessEndExe)
                            Catch ex As Exception
                                DebugUtil.CatchException(ex, False)
                            End Try
                        End If
                        '処理終了
                        Me.Timer1.Enabled = False
                        Me.Timer2.Enabled = False
                        My.Settings.currentIndex = -1
                        My.Settings.Save()
                        ToolListUtil.WriteToolListFilePath(False)
                        If My.Settings.ShowProcessEndMessage = True Then
                            MessageBox.Show("処理が終了しました。")
                        End If
                        Me.Close()
                        Exit Sub
                    Else
                        ' Per-keyword state is reset before the search so results from the
                        ' previous keyword are not carried over.
                        Me.Text = String.Format(ME_TEXT, currentIndex + 1, maxCount)
                        parentLinkIndex = 0
                        linkTitleList = New ArrayList
                        linkItemList = New ArrayList

                        keyword = keywordList(currentIndex).Trim

                        ' With IsUnique on, a keyword already in pastKeywordList is blanked in
                        ' memory and in the file, then the loop takes the next one.
                        If My.Settings.IsUnique = True Then
                            'すでに登録済みのキーワードは登録しない
                            For Each pastText As String In pastKeywordList.Split(vbCr)
                                If keyword.Equals(pastText.Trim) Then
                                    keyword = ""
                                    keywordList(currentIndex) = ""
                                    WriteUserInfo()
                                    Exit For
                                End If
                            Next
                        End If
                        ' Blank lines and skipped duplicates leave keyword empty, so the loop
                        ' moves on to the next keyword. The loop leaves only with a keyword to
                        ' search or after the finishing steps when the list runs out.
                        If String.IsNullOrEmpty(keyword) = False Then
                            Exit While
                        End If
                    End If
                End While

                ' A missing search form or keyword field means the page is not the expected one,
                ' so the keyword restarts from sign-out.
                theForm = doc.getElementById("productLinkSearch")
                If theForm Is Nothing Then
                    Call DoUrl(signOutUrl)
                    Exit Sub
                End If
                If HtmlUtil.SetHtmlTextArea(doc, "fieldKeywords", keyword) = False Then
                    Call DoUrl(signOutUrl)
                    Exit Sub
                End If
                Dim searchBtn As HTMLInputElement = doc.getElementById("go_button")
                ' Clicking search leads to a results URL with a query, handled by the results
                ' branch.
                searchBtn.click()
                Application.DoEvents()
            ElseIf url.StartsWith("https://affiliate.amazon.co.jp/gp/associates/network/build-links/individual/get-html.html?") Then
                '「他のウェブページへの貼り付け」の取得
                Dim ta As HTMLTextAreaElement

                '1つ目のタグを取得
                Dim tag As String = ""
                ' A missing text area yields an empty tag instead of an exception, so the page is
                ' still counted.
                Try
                    ta = doc.getElementById("served_html_box")
                    tag = ta.value
                Catch ex As Exception
                    tag = ""
                End Try

                ' A tag equal to the last one collected is taken for the same item loaded again,
                ' so it goes back without adding it.
                If linkItemList.Count > 0 AndAlso linkItemList(linkItemList.Count - 1) = tag Then
                    'すでに登録した商品だった場合は戻る
                    WebBrowser1.GoBack()

                    Exit Sub
                End If

                ' The tag text goes into both lists, so %ITEM_TITLE% and %ITEM_URL% receive the
                ' same text.
                linkItemList.Add(tag)
                linkTitleList.Add(tag)

                ' Reaching GetTarget triggers the upload. Otherwise GoBack returns to the results
                ' page, where the anchor scan continues after the last link clicked.
                If linkItemList.Count >= My.Settings.GetTarget Then
                    'FTPへアップロード
                    Call DoFTP()
                Else
                    WebBrowser1.GoBack()
                End If
            End If
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
            Call DoNextKeyword()
        Finally
            ' Timer1 is re-armed on every exit path, including early exits, so a page that
            ' triggers no navigation is still handled again after the interval.
            Me.Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the pages for the current keyword, picks the remote directory, uploads the pages,
    ''' records the keyword, then returns to the link builder or ends the run. It reads
    ''' linkItemList, currentIndex and ftpDirectoryIndex, and it changes ftpDirectoryIndex,
    ''' pastKeywordList and registList.
    ''' </summary>
    Private Sub DoFTP()
        Me.Timer1.Enabled = False
        Me.Timer2.Enabled = False

        Try
            ' Clearing Temp first means only pages built for this keyword are uploaded. A file
            ' that cannot be deleted is passed over.
            For Each fl As String In Directory.GetFiles("Temp")
                Try
                    File.Delete(fl)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try

        Try
            Dim ASP As String = "Amazon"
            Dim itemString As String = ""
            Dim updateString As String = ""
            Dim fileCount As Integer = 0

            Dim pageCount As Integer = 1
            ' Each page holds PagingTarget items, and the last item closes the final page.
            ' Example: 5 items, PagingTarget 2 gives index.html (items 0–1, next → index2.html),
            ' index2.html (items 2–3, previous → index.html, next → index3.html) and index3.html
            ' (item 4, previous → index2.html).
            For i As Integer = 0 To linkItemList.Count - 1
                updateString = templateItem
                updateString = updateString.Replace("%ITEM_TITLE%", linkTitleList.Item(i))
                updateString = updateString.Replace("%ITEM_URL%", linkItemList.Item(i))
                itemString = itemString + updateString

                fileCount = fileCount + 1
                If fileCount >= My.Settings.PagingTarget OrElse i = linkItemList.Count - 1 Then
                    updateString = templateBody
                    updateString = updateString.Replace("%ASP%", ASP)
                    ' The keyword goes in as stored, without the trimming used for the search.
                    updateString = updateString.Replace("%KEYWORD%", keywordList(currentIndex))
                    updateString = updateString.Replace("%ITEM%", itemString)

                    Dim replaceString As String = ""
                    Dim isPrevEnd As Boolean = False
                    Dim isNextEnd As Boolean = False
                    ' isPrevEnd and isNextEnd are true when that link should be left out. The
                    ' first page never links back, and the page holding the last item never links
                    ' forward.
                    If i = linkItemList.Count - 1 Then
                        'すべてのデータ終わり
                        If pageCount = 1 Then
                            'もし全データ終わりが1ページ目の場合
                            'リンクタグ作成 前へ
                            isPrevEnd = True
                            'リンクタグ作成 次へは無し
                            isNextEnd = True
                        Else
                            'リンクタグ作成 前へ
                            isPrevEnd = False
                            'リンクタグ作成 次へは無し
                            isNextEnd = True
                        End If
                    Else
                        If pageCount = 1 Then
                            'リンクタグ作成 前へは無し
                            isPrevEnd = True
                            'リンクタグ作成 次へ
                            isNextEnd = False
                        Else
                            'リンクタグ作成 前へ
                            isPrevEnd = False
                            'リンクタグ作成 次へ
                            isNextEnd = False
                        End If
                    End If

                    If isPrevEnd = False Then
                        ' Page 1 is named index.html rather than index1.html, so page 2's previous
                        ' link points there.
                        If pageCount = 2 Then
                            replaceString = replaceString + "<a href=""index.html"">前へ</a>　"
                        Else
                            replaceString = replaceString + "<a href=""index" + CStr(pageCount - 1) + ".html"">前へ</a>　"
                        End If
                    End If
                    If isNextEnd = False Then
                        replaceString = replaceString + "<a href=""index" + CStr(pageCount + 1) + ".html"">次へ</a>"
                    End If
                    updateString = updateString.Replace("%PAGING%", replaceString)


                    Dim fileName As String
                    If pageCount = 1 Then
                        fileName = "index.html"
                    Else
                        fileName = "index" + CStr(pageCount) + ".html"
                    End If
                    ' Pages are written in Shift-JIS. With no collected items, no page is written
                    ' and the upload step is skipped.
                    File.WriteAllText(Application.StartupPath + "\Temp\" + fileName, updateString, System.Text.Encoding.GetEncoding("Shift-JIS"))
                    updateString = ""
                    itemString = ""
                    pageCount += 1
                    fileCount = 0
                End If
            Next
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try

        Dim ftpUrl As String = ""
        Dim ftpData As String() = Nothing
        Try
            ' With IsMakeFTPDir on, every keyword uses the first FTP line and its own numbered
            ' subdirectory. Otherwise the FTP line at the keyword's index is used, with no
            ' subdirectory.
            If My.Settings.IsMakeFTPDir = True Then
                Dim ftpText As String = ftpList(0).Trim
                ftpData = ftpText.Split(",")
                ' In plain mode the number advances once per keyword, e.g. a saved 7 gives
                ' directory 8.
                If My.Settings.IsMakeFTPDirSearch = False Then
                    ftpDirectoryIndex += 1
                End If
            Else
                Dim ftpText As String = ftpList(currentIndex).Trim
                ftpData = ftpText.Split(",")
            End If

            ftpUrl = ftpData(2)
            If ftpUrl.StartsWith("ftp://") = False Then
                ftpUrl = "ftp://" + ftpUrl
            End If
            If ftpUrl.EndsWith("/") = False Then
                ftpUrl = ftpUrl + "/"
            End If
            Dim response As FtpWebResponse = Nothing
            Dim ftpReq As FtpWebRequest = Nothing
            If My.Settings.IsMakeFTPDir = True Then
                ' True means the directory still has to be made. The plain listing check sets it
                ' False when a name equal to ftpDirectoryIndex already exists, and then no
                ' MakeDirectory is sent.
                Dim isExists As Boolean = True
                If linkItemList.Count > 0 Then
                    Try
                        ftpReq = CType(WebRequest.Create(New Uri(ftpUrl)), FtpWebRequest)
                        ftpReq.Credentials = New NetworkCredential(ftpData(0), ftpData(1))
                        ftpReq.Method = WebRequestMethods.Ftp.ListDirectory
                        ftpReq.KeepAlive = False
                        ftpReq.UsePassive = My.Settings.UsePassive
                        ftpReq.Timeout = My.Settings.FTPTimeout
                        response = CType(ftpReq.GetResponse(), FtpWebResponse)

                        Dim reader As StreamReader = New StreamReader(response.GetResponseStream())
                        Dim fileList As String = reader.ReadToEnd()
                        If My.Settings.IsMakeFTPDirSearch = False Then
                            '普通にチェックする場合
                            isExists = True
                            ' Each listing line is split on spaces and its last token taken as the
                            ' name. This fits both bare name lists and lines that end with the
                            ' name.
                            For Each dirLine As String In fileList.Split(vbCr)
                                Dim tempArr As String() = dirLine.Split(" ")
                                Dim directoryName As String = tempArr(tempArr.Length - 1).Trim
                                If ftpDirectoryIndex.ToString.Equals(directoryName) = True Then
                                    'すでにディレクトリがある場合
                                    isExists = False
                                    Exit For
                                End If
                            Next
                        Else
                            '空いているディレクトリを調べる場合
                            DebugUtil.DebugWriter(DateTime.Now.ToString)
                            DebugUtil.DebugWriter("BEFORE>" & ftpDirectoryIndex)
                            DebugUtil.DebugWriter("0>" + fileList)
                            Dim lastDirectoryName As String = ""
                            ' Lines are split on whichever of CR or LF yields more pieces, so
                            ' either line-ending style works. Stray CR or LF characters are then
                            ' removed from each name.
                            Dim crLines As String() = fileList.Split(vbCr)
                            Dim lfLines As String() = fileList.Split(vbLf)
                            Dim listingLines As String()
                            If crLines.Length > lfLines.Length Then
                                listingLines = crLines
                            Else
                                listingLines = lfLines
                            End If
                            ' Raises the number until it matches no listed name. Example: existing
                            ' 1, 2 and 4 starting from 1 gives 2, then 3, and stops at 3.
                            While (True)
                                Dim isItemExists As Boolean = False
                                For Each dirLine As String In listingLines
                                    Dim tempArr As String() = dirLine.Split(" ")
                                    Dim directoryName As String = tempArr(tempArr.Length - 1).Trim
                                    directoryName = directoryName.Replace(vbCr, "").Replace(vbLf, "")
                                    lastDirectoryName = directoryName
                                    If ftpDirectoryIndex.ToString.Equals(directoryName) = True Then
                                        'すでに存在する場合は次のディレクトリ名にする
                                        isItemExists = True
                                        ftpDirectoryIndex += 1
                                        Exit For
                                    End If
                                Next
                                If isItemExists = False Then
                                    '存在するディレクトリ名ではないときは確定
                                    Exit While
                                End If
                            End While
                            DebugUtil.DebugWriter("AFTER>" & ftpDirectoryIndex & "/" & lastDirectoryName & "/" & crLines.Length & "/" & lfLines.Length)
                        End If

                        reader.Close()
                        response.Close()
                    Catch ex As Exception
                        DebugUtil.DebugWriter("LIST:" + ex.ToString)
                        ' A WebException from the listing is only logged, and the code goes on to
                        ' create the directory. Other errors are reported as well.
                        If ex.GetType.Equals(GetType(WebException)) = False Then
                            'ディレクトリが存在しない時だけ無視する
                            DebugUtil.CatchException(ex, False)
                        End If
                    Finally
                        If ftpReq IsNot Nothing Then
                            ftpReq.Abort()
                            ftpReq = Nothing
                        End If
                        If response IsNot Nothing Then
                            response.Close()
                            response = Nothing
                        End If
                    End Try
                End If

                Dim baseFtpUrl As String = ftpUrl
                ' A refusal (550), such as the directory already existing, moves to the next
                ' number and tries again. Any other failure, such as an unreachable server or a
                ' failed sign-in, ends the loop like a success or a skip, and ftpUrl keeps the
                ' last directory tried.
                While (True)
                    'フォルダ作成
                    Try
                        ftpUrl = baseFtpUrl & ftpDirectoryIndex & "/"
                        ' When creation is not needed, the first pass only sets ftpUrl and leaves
                        ' the loop.
                        If isExists = True AndAlso linkItemList.Count > 0 Then
                            ftpReq = CType(WebRequest.Create(New Uri(ftpUrl)), FtpWebRequest)
                            ftpReq.Credentials = New NetworkCredential(ftpData(0), ftpData(1))
                            ftpReq.Method = WebRequestMethods.Ftp.MakeDirectory
                            ftpReq.KeepAlive = False
                            ftpReq.UsePassive = My.Settings.UsePassive
                            ftpReq.Timeout = My.Settings.FTPTimeout
                            response = CType(ftpReq.GetResponse(), FtpWebResponse)
                        End If
                        Exit While
                    Catch ex As Exception
                        DebugUtil.DebugWriter("SEND:" + ftpUrl + vbCrLf + ex.ToString)
                        If ex.GetType.Equals(GetType(WebException)) = False Then
                            'ファイルが存在しない時だけ無視する
                            DebugUtil.CatchException(ex, False)
                        End If
                        ' The FTP status comes from the response attached to the WebException.
                        ' Without one, the loop ends.
                        Dim ftpRes As FtpWebResponse = TryCast(TryCast(ex, WebException)?.Response, FtpWebResponse)
                        If ftpRes Is Nothing OrElse ftpRes.StatusCode <> FtpStatusCode.ActionNotTakenFileUnavailable Then
                            Exit While
                        End If
                        ftpDirectoryIndex += 1
                    Finally
                        If ftpReq IsNot Nothing Then
                            ftpReq.Abort()
                            ftpReq = Nothing
                        End If
                        If response IsNot Nothing Then
                            response.Close()
                            response = Nothing
                        End If
                    End Try
                End While
            End If
            ' Every file in Temp is uploaded into ftpUrl under its own name. UseBinary False sends
            ' it in ASCII mode.
            If linkItemList.Count > 0 Then
                For Each fileName As String In Directory.GetFiles("Temp")
                    Try
                        Dim upName As String = Path.GetFileName(fileName)

                        ftpReq = CType(WebRequest.Create(New Uri(ftpUrl + upName)), FtpWebRequest)
                        ftpReq.Credentials = New NetworkCredential(ftpData(0), ftpData(1))
                        ftpReq.Method = WebRequestMethods.Ftp.UploadFile
                        ftpReq.KeepAlive = False
                        ftpReq.UseBinary = False
                        ftpReq.UsePassive = My.Settings.UsePassive
                        ftpReq.Timeout = My.Settings.FTPTimeout
                        Using reqStream As Stream = ftpReq.GetRequestStream(), readStream As FileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                            ' The file is copied to the request stream in 1024-byte chunks until
                            ' Read returns 0.
                            Dim buffer As Byte() = New Byte(1023) {}
                            Dim length As Integer = 0
                            While (True)
                                length = readStream.Read(buffer, 0, buffer.Length)
                                If length = 0 Then
                                    Exit While
                                End If
                                reqStream.Write(buffer, 0, length)
                            End While
                        End Using
                        response = CType(ftpReq.GetResponse(), FtpWebResponse)
                    Catch ex As Exception
                        DebugUtil.DebugWriter("UP:" + ftpUrl + fileName.Substring(fileName.LastIndexOf("\") + 1) + vbCrLf + fileName + vbCrLf + ex.ToString)
                        DebugUtil.CatchException(ex, False)
                    Finally
                        ' Each local page is deleted after its upload attempt, whether it
                        ' succeeded or failed.
                        File.Delete(fileName)
                        If ftpReq IsNot Nothing Then
                            ftpReq.Abort()
                            ftpReq = Nothing
                        End If
                        If response IsNot Nothing Then
                            response.Close()
                            response = Nothing
                        End If
                    End Try
                Next
            End If

        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try

        ' The keyword is recorded as done even when nothing was collected, so IsUnique skips it on
        ' later runs.
        pastKeywordList = pastKeywordList + keywordList(currentIndex) + vbCrLf
        If linkItemList.Count > 0 Then
            ftpUrl = ftpUrl.Replace(ftpData(2), ftpData(3))

            registList = registList + keywordList(currentIndex) + "," + "http://" + ftpUrl.Replace("ftp://", "") + vbCrLf
        End If

        Call WriteUserInfo()

        ' On a pass, the browser goes back to the link builder, where the keyword loop takes the
        ' next keyword. Otherwise the run ends and the saved position is cleared.
        If NinsyouUtil.NinsyouCheck() = True Then
            Call DoUrl("https://affiliate.amazon.co.jp/gp/associates/network/build-links/individual/main.html")
        Else
            Me.Timer1.Enabled = False
            Me.Timer2.Enabled = False
            My.Settings.currentIndex = -1
            My.Settings.Save()
            ToolListUtil.WriteToolListFilePath(False)
            MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Timer1 is armed before navigating, so a page that never completes still leads to DoPage
    ''' after the interval. Navigation is skipped once the browser is disposed, e.g. during closing.
    ''' </summary>
    Private Sub DoUrl(strUrl As String)
        Me.Timer1.Enabled = True
        Dim myUri As New Uri(strUrl)
        If WebBrowser1 IsNot Nothing AndAlso WebBrowser1.IsDisposed = False Then
            WebBrowser1.Navigate(myUri)
        End If
    End Sub

    ''' <summary>
    ''' Each completed document restarts the fallback delay and arms Timer2. Timer2 disables itself
    ''' on its tick, so it runs DoPage once per completion.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(sender As System.Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Try
            Me.Timer1.Stop()
            Me.Timer1.Start()
            Me.Timer2.Enabled = True
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Try
            Form2.ShowDialog()
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Try
            Using fh As New OWCommon.FormHelp()
                fh.ShowDialog()
            End Using
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Fallback path: it stops any load still pending and handles whatever page is showing.
    ''' DoPage's Finally arms it again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            Me.WebBrowser1.Stop()
            Me.Timer1.Enabled = False
            DoPage()
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Switches itself off first, so each DocumentCompleted leads to exactly one DoPage call from
    ''' this timer.
    ''' </summary>
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick
        Try
            Me.Timer2.Enabled = False
            DoPage()
        Catch ex As Exception
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

End Class

''' <summary>
''' Fills the dialog from My.Settings when it loads, and when OK is clicked writes every control
''' back to My.Settings and saves before closing; Cancel closes without writing anything itself. The
''' two radio groups map to fixed counts: 10 to 1000 items fetched and 10 to 100 per page. The
''' history-clear button only sets currentIndex to -1. Every handler catches its exceptions and
''' shows them in a warning box.
''' </summary>
Public Class Form2


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ' NumericUpDown1 keeps its value between its Minimum of 1 and Maximum of 99999999, so
            ' only values in that range reach DocumentReadTimer.
            My.Settings.DocumentReadTimer = NumericUpDown1.Value
            My.Settings.FTPTimeout = NumericUpDown2.Value
            My.Settings.ShowProcessEndMessage = CheckBox1.Checked
            My.Settings.IsDeleteKeyword = CheckBox5.Checked
            My.Settings.IsMakeFTPDir = CheckBox3.Checked
            My.Settings.IsMakeFTPDirSearch = CheckBox4.Checked
            My.Settings.IsUnique = CheckBox7.Checked
            My.Settings.UsePassive = CheckBox6.Checked
            My.Settings.ShowErrorMessage = CheckBox2.Checked
            My.Settings.ProcessEndExe = TextBox1.Text
            My.Settings.KeywordFilePath = TextBox2.Text

            ' If no button in the group is checked, PagingTarget keeps its previous value. The
            ' same holds for GetTarget below.
            If btnPage_10.Checked Then
                My.Settings.PagingTarget = 10
            ElseIf btnPage_20.Checked Then
                My.Settings.PagingTarget = 20
            ElseIf btnPage_50.Checked Then
                My.Settings.PagingTarget = 50
            ElseIf btnPage_100.Checked Then
                My.Settings.PagingTarget = 100
            End If


            If btnAll_10.Checked Then
                My.Settings.GetTarget = 10
            ElseIf btnAll_20.Checked Then
                My.Settings.GetTarget = 20
            ElseIf btnAll_50.Checked Then
                My.Settings.GetTarget = 50
            ElseIf btnAll_100.Checked Then
                My.Settings.GetTarget = 100
            ElseIf btnAll_200.Checked Then
                My.Settings.GetTarget = 200
            ElseIf btnAll_300.Checked Then
                My.Settings.GetTarget = 300
            ElseIf btnAll_500.Checked Then
                My.Settings.GetTarget = 500
            ElseIf btnAll_1000.Checked Then
                My.Settings.GetTarget = 1000
            End If
            ' If an assignment above throws, Save and Close are skipped and the dialog stays open.
            ' Settings already assigned stay changed in memory but are not saved.
            My.Settings.Save()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The default keyword path sits under the program folder. It is saved at once, so it
            ' persists even if the user then cancels.
            If String.IsNullOrEmpty(My.Settings.KeywordFilePath) Then
                My.Settings.KeywordFilePath = Application.StartupPath & "\Amazon\Keyword.txt"
                My.Settings.Save()
            End If

            ' Setting Value outside the control's range throws. For example, a stored
            ' DocumentReadTimer of 0 is below Minimum 1. The Catch reports the error, and the
            ' controls after this line keep their designer defaults.
            NumericUpDown1.Value = My.Settings.DocumentReadTimer
            NumericUpDown2.Value = My.Settings.FTPTimeout
            CheckBox1.Checked = My.Settings.ShowProcessEndMessage
            CheckBox5.Checked = My.Settings.IsDeleteKeyword
            CheckBox3.Checked = My.Settings.IsMakeFTPDir
            CheckBox4.Checked = My.Settings.IsMakeFTPDirSearch
            CheckBox7.Checked = My.Settings.IsUnique
            CheckBox6.Checked = My.Settings.UsePassive
            CheckBox2.Checked = My.Settings.ShowErrorMessage
            TextBox1.Text = My.Settings.ProcessEndExe
            TextBox2.Text = My.Settings.KeywordFilePath


            ' An unrecognised PagingTarget falls back to 10.
            Select Case My.Settings.PagingTarget
                Case 10
                    btnPage_10.Checked = True
                Case 20
                    btnPage_20.Checked = True
                Case 50
                    btnPage_50.Checked = True
                Case 100
                    btnPage_100.Checked = True
                Case Else
                    btnPage_10.Checked = True
            End Select

            ' An unrecognised GetTarget falls back to 100, while the designer's initial choice is
            ' 10.
            Select Case My.Settings.GetTarget
                Case 10
                    btnAll_10.Checked = True
                Case 20
                    btnAll_20.Checked = True
                Case 50
                    btnAll_50.Checked = True
                Case 100
                    btnAll_100.Checked = True
                Case 200
                    btnAll_200.Checked = True
                Case 300
                    btnAll_300.Checked = True
                Case 500
                    btnAll_500.Checked = True
                Case 1000
                    btnAll_1000.Checked = True
                Case Else
                    btnAll_100.Checked = True
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Try
            ' This handler does not call Save. A later Save, such as the one OK runs, persists the
            ' -1 along with the other settings.
            My.Settings.currentIndex = -1
        Catch ex As Exception
            MessageBox.Show(ex.Message, "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class

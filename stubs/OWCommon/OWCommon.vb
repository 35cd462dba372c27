' Stand-in for the maker's OWC.dll (namespace OWCommon), which can't be had: only the members
' that the program calls, each doing its own work. The licence check refuses every licence, so
' the program runs as its trial.
Imports System.Collections.ObjectModel
Imports System.Configuration
Imports System.Text

''' <summary>Keeps the program's forms, help text and settings for the other members.</summary>
Public Class MainClass
    Friend Shared MainForm As Form
    Friend Shared ReadMe As String = ""
    Friend Shared Settings As ApplicationSettingsBase

    Public Shared Sub Initialize(mainForm As Form, settingsForm As Form, readMe As String, settings As ApplicationSettingsBase)
        MainClass.MainForm = mainForm
        MainClass.ReadMe = readMe
        MainClass.Settings = settings
        Dim product = CType(Attribute.GetCustomAttribute(mainForm.GetType().Assembly, GetType(Reflection.AssemblyProductAttribute)), Reflection.AssemblyProductAttribute)
        mainForm.Text = If(product Is Nothing, mainForm.GetType().Assembly.GetName().Name, product.Product)
    End Sub

    Friend Shared Function Setting(name As String) As Boolean
        Return Settings IsNot Nothing AndAlso CBool(Settings(name))
    End Function
End Class

''' <summary>The licence check. No licence is ever accepted: the program runs as the trial.</summary>
Public Class NinsyouUtil
    Private Shared trialStarted As Boolean = False

    Public Shared Function InitNinsyou(key As String, isTrialAllowed As Boolean, code As Long) As Boolean
        MainClass.MainForm.Text = MainClass.MainForm.Text + "【試用版】"
        trialStarted = True
        Return True
    End Function

    Public Shared Function Ninsyou5(index As Long) As Boolean
        Return trialStarted
    End Function

    Public Shared Function NinsyouCheck() As Boolean
        Return False
    End Function
End Class

Public Class MainUtil
    Private Shared args As New List(Of String)

    Public Shared Sub GetCommandLineArgs(commandLineArgs As ReadOnlyCollection(Of String))
        args = New List(Of String)(commandLineArgs)
    End Sub

    Public Shared Function IsAutoKidou() As Boolean
        Return args.Exists(Function(a) a.Equals("/auto", StringComparison.OrdinalIgnoreCase))
    End Function
End Class

''' <summary>Error and debug log files in the program folder.</summary>
Public Class DebugUtil
    Public Shared Sub CatchException(ex As Exception, isFatal As Boolean)
        File.AppendAllText(Path.Combine(Application.StartupPath, "error.log"), DateTime.Now.ToString() + " " + ex.ToString() + vbCrLf)
        If MainClass.Setting("ShowErrorMessage") Then
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Public Shared Sub DebugWriter(text As String)
        If MainClass.Setting("DebugMode") Then
            File.AppendAllText(Path.Combine(Application.StartupPath, "debug.log"), text + vbCrLf)
        End If
    End Sub
End Class

''' <summary>Shift_JIS text files; a file that isn't there leaves the variable as it was.</summary>
Public Class FileUtil
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    Public Shared Sub ReadFile(ByRef lines As String(), name As String)
        ReadFileByFullPath(lines, Path.Combine(Application.StartupPath, name))
    End Sub

    Public Shared Sub ReadFile(ByRef text As String, name As String)
        Dim fullPath = Path.Combine(Application.StartupPath, name)
        If File.Exists(fullPath) Then text = File.ReadAllText(fullPath, SJIS)
    End Sub

    Public Shared Sub ReadFileByFullPath(ByRef lines As String(), fullPath As String)
        If File.Exists(fullPath) Then lines = File.ReadAllLines(fullPath, SJIS)
    End Sub

    Public Shared Sub WriteFile(text As String, name As String)
        WriteFileByFullPath(text, Path.Combine(Application.StartupPath, name))
    End Sub

    Public Shared Sub WriteFileByFullPath(text As String, fullPath As String)
        File.WriteAllText(fullPath, text, SJIS)
    End Sub
End Class

Public Class HtmlUtil
    ''' <summary>Sets the input or textarea of that name (or id); False when there is none.</summary>
    Public Shared Function SetHtmlTextArea(doc As mshtml.HTMLDocument, name As String, value As String) As Boolean
        For Each tagName In {"input", "textarea"}
            For Each element As Object In doc.getElementsByTagName(tagName)
                If name.Equals(element.name) OrElse name.Equals(element.id) Then
                    element.value = value
                    Return True
                End If
            Next
        Next
        Return False
    End Function
End Class

Public Class ToolListUtil
    ''' <summary>Writes the program's path and the flag to ToolList.txt, for a launcher that chains tools.</summary>
    Public Shared Sub WriteToolListFilePath(flag As Boolean)
        FileUtil.WriteFile(Application.ExecutablePath + "," + flag.ToString(), "ToolList.txt")
    End Sub
End Class

''' <summary>A dialog showing the ReadMe text.</summary>
Public Class FormHelp
    Inherits Form

    Public Sub New()
        Text = "ヘルプ"
        ClientSize = New Drawing.Size(560, 420)
        StartPosition = FormStartPosition.CenterParent
        Dim box As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
                                     .Dock = DockStyle.Fill, .Text = MainClass.ReadMe.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)}
        Controls.Add(box)
        AddHandler Shown, Sub() box.Select(0, 0)
    End Sub
End Class

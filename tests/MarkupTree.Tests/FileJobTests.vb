Imports System.IO
Imports System.Text

''' <summary>
''' The file jobs: open, save, save as, reload, new window, command line, the unsaved-changes
''' prompt, the window layout and the desktop opener, driven through the main window's menus.
''' File dialogs and message boxes are answered from a timer, as a user would answer them.
''' </summary>
Public Class FileJobTests
    Implements IDisposable

    ''' <summary>
    ''' Shared encoding for most test files, both written and read back.
    ''' </summary>
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    ' A page with every markup node kind that the profile can tell apart.
    Private Const Page As String =
        "<!DOCTYPE html>" & vbLf &
        "<html lang=""ja"">" & vbLf &
        "<head>" & vbLf &
        "<meta charset=""x"">" & vbLf &
        "<title>テスト文書</title>" & vbLf &
        "<style type=""text/css"">body { color: red; }</style>" & vbLf &
        "<script>if (a < b) { x = 1; }</script>" & vbLf &
        "</head>" & vbLf &
        "<body class=""main"">" & vbLf &
        "<!-- コメント -->" & vbLf &
        "<p>日本語<br>二行目</p>" & vbLf &
        "<?php echo 1; ?>" & vbLf &
        "<![CDATA[ x ]]>" & vbLf &
        "</body>" & vbLf &
        "</html>" & vbLf

    ' The same page as the default profile writes it (two-space indent).
    Private Const Saved As String =
        "<!DOCTYPE html>" & vbLf &
        "<html lang=""ja"">" & vbLf &
        "  <head>" & vbLf &
        "    <meta charset=""x"" />" & vbLf &
        "    <title>" & vbLf &
        "      テスト文書" & vbLf &
        "    </title>" & vbLf &
        "    <style type=""text/css"">" & vbLf &
        "body { color: red; }</style>" & vbLf &
        "    <script>" & vbLf &
        "if (a < b) { x = 1; }</script>" & vbLf &
        "  </head>" & vbLf &
        "  <body class=""main"">" & vbLf &
        "    <!-- コメント -->" & vbLf &
        "    <p>" & vbLf &
        "      日本語" & vbLf &
        "      <br />" & vbLf &
        "      二行目" & vbLf &
        "    </p>" & vbLf &
        "    <?php echo 1; ?>" & vbLf &
        "    <![CDATA[ x ]]>" & vbLf &
        "  </body>" & vbLf &
        "</html>" & vbLf

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own folder of files.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "mt-files-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The same queue as Answers. Paths and DialogResult values put here are taken in order to
    ''' answer the dialogs that the next menu action raises.
    ''' </summary>
    Private ReadOnly mAnswers As Queue(Of Object) = Answers
    ''' <summary>
    ''' Holds the settings file as it was before StartWindow changed it. Nothing means the settings
    ''' were not touched, so Dispose writes nothing back.
    ''' </summary>
    Private mConfigBytes As Byte()

    Public Sub New()
        ' Made up front, because MakeFile writes straight into it.
        Directory.CreateDirectory(mFolder)
    End Sub

    ''' <summary>
    ''' Starts a main window with a profile that tells every node kind apart and knows META and BR
    ''' as empty elements (as a user sets it in the settings dialog); the settings file is put back
    ''' in Dispose.
    ''' </summary>
    Private Function StartWindow() As FormMarkupMain
        Dim xForm As FormMarkupMain = StartMainWindow()
        ' Later calls in the same test only start a window. The settings are changed and backed up
        ' once, so the first backup stays the original.
        If mConfigBytes IsNot Nothing Then Return xForm
        mConfigBytes = File.ReadAllBytes(gIniFileName)
        With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\SettingType")
            With .Thread("SettingTypeType")
                ' Every checkbox whose key starts with chkMarkup is turned on.
                For Each xKey As String In .Key
                    If xKey.StartsWith("chkMarkup") Then .Thread(xKey).AddData("True", "Checked")
                Next
            End With
            ' META and BR are added to the empty-element list. Each gets a Text, a SubItem and an
            ' EmptyElement entry. The Saved text shows the effect as "<meta … />" and "<br />".
            With .Thread("WriteSetting").Thread("WriteSettingType").Thread("livEmptyElementList").Thread("ListViewItem")
                For Each xTag As String In {"META", "BR"}
                    With .CreateThread(xTag)
                        .AddData(xTag, "Text")
                        .CreateThread("SubItem").AddData(xTag, xTag)
                        .Thread("SubItem").AddData("有効", "EmptyElement")
                    End With
                Next
            End With
        End With
        ' The changed settings are written to the settings file; Dispose puts the original bytes
        ' back.
        Call New DataSaveLoadClass().SaveXml(gConfig, gIniFileName, "config")
        Return xForm
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Answers a test left unused must not reach the next test's dialogs.
        mAnswers.Clear()
        ' Closing a window takes it out of gForms, as ClosingModifiedDocumentAsksToSave checks, so
        ' the loop walks a copy.
        For Each xForm As FormMarkupMain In gForms.Values.Cast(Of FormMarkupMain).ToList()
            ' Clearing the update flag keeps a modified window from asking to save while it
            ' closes.
            If xForm.App IsNot Nothing Then xForm.App.Undo.UpdateFlag = False
            xForm.Close()
        Next
        ' The last window closed the databases; they are dropped so a later window opens them.
        gSqlLib = Nothing
        gSqlWork = Nothing
        gCommand = Nothing
        ' Only written back when StartWindow saved a copy.
        If mConfigBytes IsNot Nothing Then File.WriteAllBytes(gIniFileName, mConfigBytes)
        Messages.Clear()
    End Sub

    ''' <summary>
    ''' LF is first replaced by the wanted newline, then the text is encoded, with the preamble
    ''' prepended when vBom is set. For example, "a" &amp; vbLf &amp; "b" with vbCrLf becomes "a",
    ''' CR, LF, "b".
    ''' </summary>
    Private Function MakeFile(vName As String, vText As String, vEncoding As Encoding, vNewLine As String, Optional vBom As Boolean = False) As String
        Dim xPath As String = Path.Combine(mFolder, vName)
        Dim xBytes As New List(Of Byte)
        If vBom Then xBytes.AddRange(vEncoding.GetPreamble())
        xBytes.AddRange(vEncoding.GetBytes(vText.Replace(vbLf, vNewLine)))
        File.WriteAllBytes(xPath, xBytes.ToArray())
        Return xPath
    End Function

    ''' <summary>
    ''' The same bytes as MakeFile, without the file. Tests compare these with what a save wrote.
    ''' </summary>
    Private Function Bytes(vText As String, vEncoding As Encoding, vNewLine As String, Optional vBom As Boolean = False) As Byte()
        Dim xBytes As New List(Of Byte)
        If vBom Then xBytes.AddRange(vEncoding.GetPreamble())
        xBytes.AddRange(vEncoding.GetBytes(vText.Replace(vbLf, vNewLine)))
        Return xBytes.ToArray()
    End Function

    ' File > Open, answering the dialog with vPath.
    Private Sub OpenByMenu(vForm As FormMarkupMain, vPath As String)
        ' Queued before the click, so the answer is ready when the dialog asks for a path.
        mAnswers.Enqueue(vPath)
        vForm.mnuFileOpen.PerformClick()
    End Sub

    ''' <summary>
    ''' Walks the whole subtree depth-first, parent before children. Unlike the CSS tests' helper,
    ''' it reaches every level.
    ''' </summary>
    Private Shared Function Captions(vNodes As TreeNodeCollection) As List(Of String)
        Dim xList As New List(Of String)
        For Each xNode As TreeNode In vNodes
            xList.Add(xNode.Text.Trim())
            xList.AddRange(Captions(xNode.Nodes))
        Next
        Return xList
    End Function

    <Theory>
    <InlineData("utf8bom.html", "utf-8", True, vbLf, "UTF-8 BOM有", "LF")>
    <InlineData("utf8.htm", "utf-8", False, vbLf, "UTF-8 BOM無", "LF")>
    <InlineData("euc.html", "EUC-JP", False, vbCrLf, "EUC", "CR LF")>
    <InlineData("utf16.xml", "utf-16", True, vbCrLf, "UTF-16", "CR LF")>
    <InlineData("mac.txt", "Shift_JIS", False, vbCr, "Shift-JIS", "CR")>
    Public Sub OpenShowsTreeWithEncodingNewlineAndTitle(vName As String, vEncoding As String, vBom As Boolean, vNewLine As String, vEncodingLabel As String, vNewLineLabel As String)
        Dim xForm As FormMarkupMain = StartWindow()
        ' Each row writes the same page in its own encoding, BOM choice and newline. It then
        ' expects these labels in the status bar.
        Dim xPath As String = MakeFile(vName, Page, Encoding.GetEncoding(vEncoding), vNewLine, vBom)
        OpenByMenu(xForm, xPath)
        Assert.Empty(Messages)
        Assert.Equal(xPath & " - MarkupTree", xForm.Text)
        Assert.Equal(vEncodingLabel, xForm.lblEncoding.Text)
        Assert.Equal(vNewLineLabel, xForm.lblNewLine.Text)
        ' GetNodeCount(True) counts nested nodes too, so the label must show the size of the whole
        ' tree.
        Assert.Equal(xForm.TreeView1.GetNodeCount(True) & "ノード", xForm.lblNodeCount.Text)
        ' Once a file is open, the document kind can no longer be switched.
        Assert.False(xForm.ToolStripSourceType.Enabled)
        ' The root node is found by its key "Top". Its caption is the file name, and it must be
        ' expanded.
        Dim xTop As TreeNode = xForm.TreeView1.Nodes("Top")
        Assert.Equal(vName, xTop.Text)
        Assert.True(xTop.IsExpanded)
        Dim xCaptions As List(Of String) = Captions(xTop.Nodes)
        ' Text content such as "日本語" is expected as a node of its own, beside the element nodes.
        For Each xCaption As String In {"html", "head", "meta", "title", "テスト文書", "style", "script", "body", "p", "日本語", "br"}
            Assert.Contains(xCaption, xCaptions)
        Next
    End Sub

    <Fact>
    Public Sub CssFileOpensAsCssDocument()
        Dim xForm As FormMarkupMain = StartWindow()
        ' A .css file must put the window in its CSS kind. The selector "div p" must give both
        ' "div" and "p" nodes.
        Dim xPath As String = MakeFile("style.css", "/* 色 */" & vbLf & "body { color: red; }" & vbLf & "div p { margin: 0; }" & vbLf, SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        Assert.Empty(Messages)
        Assert.Equal("CSS", xForm.ToolStripSourceType.Text)
        Assert.IsType(Of AppCssApplicationClass)(xForm.App)
        Dim xCaptions As List(Of String) = Captions(xForm.TreeView1.Nodes("Top").Nodes)
        Assert.Contains("body", xCaptions)
        Assert.Contains("div", xCaptions)
        Assert.Contains("p", xCaptions)
    End Sub

    <Fact>
    Public Sub MalformedFileGivesParserMessageAndNoTree()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xPath As String = MakeFile("bad.html", "<html><body>" & vbLf & "<p>閉じていない</span></body></html>" & vbLf, SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        Assert.Contains(Messages, Function(m) m.Contains("終了タグが不正です。2行のタグ「p」に対する終了タグが「span」で閉じられている。"))
        ' A failed open leaves the window without a path and with the kind box enabled. Only the
        ' root node remains, and the file list does not hold the file.
        Assert.Equal("", xForm.App.OpenFilePath)
        Assert.True(xForm.ToolStripSourceType.Enabled)
        Assert.Equal(1, xForm.TreeView1.GetNodeCount(True))
        Assert.False(gFileList.ExistsFile(xPath))
    End Sub

    <Fact>
    Public Sub SaveWritesTreeInFileEncodingAndNewlineWithBackup()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xPath As String = MakeFile("page.html", Page, Encoding.GetEncoding("EUC-JP"), vbLf)
        OpenByMenu(xForm, xPath)
        ' Yes answers the question asked before a file is overwritten for the first time.
        mAnswers.Enqueue(DialogResult.Yes)
        xForm.mnuFileSave.PerformClick()
        Assert.Contains("初めて上書きする", Messages.Single())
        ' The save keeps the file's EUC-JP encoding and LF newlines. The original bytes go into a
        ' backup_markuptree folder beside it.
        Assert.Equal(Bytes(Saved, Encoding.GetEncoding("EUC-JP"), vbLf), File.ReadAllBytes(xPath))
        Assert.Equal(Bytes(Page, Encoding.GetEncoding("EUC-JP"), vbLf), File.ReadAllBytes(Path.Combine(mFolder, "backup_markuptree", "page.html")))
        ' The folder must hold only the edited page and the backup folder.
        Assert.Equal({"backup_markuptree", "page.html"}, Directory.GetFileSystemEntries(mFolder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        ' The question is asked once per file.
        xForm.mnuFileSave.PerformClick()
        Assert.Single(Messages)
    End Sub

    <Fact>
    Public Sub SaveAsSjisAndUtf8WriteNewFiles()
        Dim xForm As FormMarkupMain = StartWindow()
        ' The source is UTF-8 with a BOM and CRLF. Each save-as must change the encoding but keep
        ' CRLF.
        Dim xPath As String = MakeFile("page.html", Page, Encoding.UTF8, vbCrLf, True)
        OpenByMenu(xForm, xPath)
        Dim xSjis As String = Path.Combine(mFolder, "sjis.html")
        mAnswers.Enqueue(xSjis)
        xForm.mnuFileSaveAsSJIS.PerformClick()
        Assert.Equal(Bytes(Saved, SJIS, vbCrLf), File.ReadAllBytes(xSjis))
        ' After a Shift_JIS save-as, the label reads "Shift_JIS". A file opened in that encoding
        ' shows "Shift-JIS".
        Assert.Equal("Shift_JIS", xForm.lblEncoding.Text)
        Assert.Equal(xSjis, xForm.App.OpenFilePath)
        ' The file list follows the window to its new path and forgets the old one.
        Assert.True(gFileList.ExistsFile(xSjis))
        Assert.False(gFileList.ExistsFile(xPath))
        Dim xUtf8 As String = Path.Combine(mFolder, "utf8.html")
        mAnswers.Enqueue(xUtf8)
        xForm.mnuFileSaveAsUTF8.PerformClick()
        Assert.Equal(Bytes(Saved, New UTF8Encoding(False), vbCrLf), File.ReadAllBytes(xUtf8))
        Assert.Equal("UTF-8 BOM無", xForm.lblEncoding.Text)
        ' A save-as to a new file raises no first-overwrite question.
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ReloadRereadsFileAfterAsking()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xPath As String = MakeFile("page.html", "<html><body><p>old</p></body></html>", SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        File.WriteAllText(xPath, "<html><body><p>new</p><p>two</p></body></html>", SJIS)
        ' No keeps the old tree even though the file has changed on disk. Yes then rereads it, so
        ' two questions are counted.
        mAnswers.Enqueue(DialogResult.No)
        xForm.mnuReload.PerformClick()
        Assert.Contains("old", Captions(xForm.TreeView1.Nodes))
        mAnswers.Enqueue(DialogResult.Yes)
        xForm.mnuReload.PerformClick()
        Assert.Equal(2, Messages.Count)
        Assert.Contains("two", Captions(xForm.TreeView1.Nodes))
        Assert.DoesNotContain("old", Captions(xForm.TreeView1.Nodes))
        ' After the reload, the file list's FormNo for the path still leads back to this window
        ' through gForms.
        Assert.Same(xForm, gForms(CInt(gFileList.FileList.Thread(xPath).DataValue("FormNo"))))
    End Sub

    ' Selects the first node with the caption and renames the tag in its panel, as a user edits it.
    Private Shared Sub RenameTag(vForm As FormMarkupMain, vFrom As String, vTo As String)
        ' The first node with the caption, in depth-first order.
        vForm.TreeView1.SelectedNode = FindNode(vForm.TreeView1.Nodes, vFrom)
        ' The panel follows the selection on a timer.
        For i As Integer = 1 To 100
            ' The panel is polled for up to 100 × 20 ms. The new name is typed even if the panel
            ' never showed the tag.
            Application.DoEvents()
            If vForm.txtTag.Visible AndAlso vForm.txtTag.Text = vFrom Then Exit For
            Threading.Thread.Sleep(20)
        Next
        vForm.txtTag.Text = vTo
    End Sub

    Private Shared Function FindNode(vNodes As TreeNodeCollection, vCaption As String) As TreeNode
        ' Returns the first match, a parent before its children, or Nothing when no caption
        ' matches.
        For Each xNode As TreeNode In vNodes
            If xNode.Text.Trim() = vCaption Then Return xNode
            Dim xFound As TreeNode = FindNode(xNode.Nodes, vCaption)
            If xFound IsNot Nothing Then Return xFound
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub DecliningFirstOverwriteQuestionKeepsFileAndDocumentModified()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xPath As String = MakeFile("page.html", "<html><body><p>x</p></body></html>", SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        RenameTag(xForm, "p", "div")
        mAnswers.Enqueue(DialogResult.No)
        xForm.mnuFileSave.PerformClick()
        Assert.Contains("初めて上書きする", Messages.Single())
        ' Declining leaves the file's bytes as they were. The update flag stays set, so closing
        ' will still ask.
        Assert.Equal("<html><body><p>x</p></body></html>", File.ReadAllText(xPath, SJIS))
        Assert.True(xForm.App.Undo.UpdateFlag)
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes, True, False)>
    <InlineData(DialogResult.No, False, False)>
    <InlineData(DialogResult.Cancel, False, True)>
    Public Sub ClosingModifiedDocumentAsksToSave(vAnswer As DialogResult, vSaved As Boolean, vStaysOpen As Boolean)
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xPath As String = MakeFile("page.html", "<html><body><p>x</p></body></html>", SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        RenameTag(xForm, "p", "div")
        mAnswers.Enqueue(vAnswer)
        ' The second Yes answers the first-overwrite question that saving raises in the Yes case.
        ' It is left unused otherwise, and Dispose clears it.
        mAnswers.Enqueue(DialogResult.Yes)
        xForm.mnuFileExit.PerformClick()
        Assert.Equal("page.htmlは更新されています。保存しますか？", Messages.First())
        ' The file holds "<div>" only when the answer saved it. The window stays in gForms only
        ' when the answer was Cancel.
        Assert.Equal(vSaved, File.ReadAllText(xPath, SJIS).Contains("<div>"))
        Assert.Equal(vStaysOpen, gForms.ContainsValue(xForm))
    End Sub

    <Fact>
    Public Sub CommandLineFilesOpenInWindows()
        Dim xFirst As String = MakeFile("first.html", "<html><p>1</p></html>", SJIS, vbCrLf)
        Dim xSecond As String = MakeFile("second.css", "a { color: red; }", SJIS, vbCrLf)
        ' Other types and missing files are passed over.
        Dim xOther As String = MakeFile("other.png", "x", SJIS, vbCrLf)
        ' gCommand is set before the window starts, so the new window takes its files from it.
        gCommand = New CommandLineClass({xFirst, xOther, Path.Combine(mFolder, "missing.html"), xSecond}, True)
        Dim xForm As FormMarkupMain = StartWindow()
        ' The window clears gCommand once it has used it. The first file opens here and the .css
        ' file opens in a second window.
        Assert.Null(gCommand)
        Assert.Equal(xFirst, xForm.App.OpenFilePath)
        Dim xOthers = gForms.Values.Cast(Of FormMarkupMain).Where(Function(f) f IsNot xForm).ToList()
        Assert.Equal(xSecond, xOthers.Single().App.OpenFilePath)
        Assert.Equal("CSS", xOthers.Single().ToolStripSourceType.Text)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub NewWindowIsEmptyAndItsFirstSaveAsksForName()
        Dim xForm As FormMarkupMain = StartWindow()
        xForm.mnuFileNew.PerformClick()
        ' File > New must add exactly one more window.
        Dim xNew As FormMarkupMain = gForms.Values.Cast(Of FormMarkupMain).Single(Function(f) f IsNot xForm)
        Assert.Equal("", xNew.App.OpenFilePath)
        Assert.True(xNew.ToolStripSourceType.Enabled)
        Dim xPath As String = Path.Combine(mFolder, "new.html")
        ' A document with no path asks for a name on its first save. The path is the answer.
        mAnswers.Enqueue(xPath)
        xNew.mnuFileSave.PerformClick()
        Assert.True(File.Exists(xPath))
        Assert.Equal(xPath, xNew.App.OpenFilePath)
        Assert.True(gFileList.ExistsFile(xPath))
        ' Opening a file that is open in another window opens no new window.
        OpenByMenu(xForm, xPath)
        Assert.Equal("", xForm.App.OpenFilePath)
        ' A window started while a dialog is up (a second start of the program) closes at once
        ' and is not counted.
        gDaialogFlag = True
        ' DoEvents lets the new form's start-up run. The count stays at two, which shows the form
        ' left gForms again.
        Call New FormMarkupMain().Show()
        Application.DoEvents()
        gDaialogFlag = False
        Assert.Equal(2, gForms.Count)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub SaveAllSavesEveryWindow()
        Dim xFirst As String = MakeFile("first.html", "<html><p>1</p></html>", SJIS, vbCrLf)
        Dim xSecond As String = MakeFile("second.html", "<html><p>2</p></html>", SJIS, vbCrLf)
        ' Both files open from the command line, one per window. Each is then renamed, so each
        ' needs a first-overwrite answer.
        gCommand = New CommandLineClass({xFirst, xSecond}, True)
        Dim xForm As FormMarkupMain = StartWindow()
        For Each xWindow As FormMarkupMain In gForms.Values
            RenameTag(xWindow, "p", "div")
        Next
        mAnswers.Enqueue(DialogResult.Yes)
        mAnswers.Enqueue(DialogResult.Yes)
        xForm.mnuAllFileSave.PerformClick()
        ' One first-overwrite question for each window.
        Assert.Equal(2, Messages.Count)
        Assert.Contains("<div>", File.ReadAllText(xFirst, SJIS))
        Assert.Contains("<div>", File.ReadAllText(xSecond, SJIS))
    End Sub

    <Fact>
    Public Sub WindowLayoutIsKeptForNextStart()
        Dim xForm As FormMarkupMain = StartWindow()
        xForm.SetBounds(50, 60, 700, 500)
        xForm.SplitContainer1.SplitterDistance = 260
        ' Closing stores the bounds and the splitter distance. The second StartWindow returns
        ' early, so the new window reads them from the stored settings.
        xForm.Close()
        Dim xNext As FormMarkupMain = StartWindow()
        Assert.Equal(New Rectangle(50, 60, 700, 500), xNext.Bounds)
        Assert.Equal(260, xNext.SplitContainer1.SplitterDistance)
    End Sub

    <Fact>
    Public Sub OpenInBrowserSettingsFolderAndHelpGoToDesktopOpener()
        Dim xLog As String = Path.Combine(mFolder, "xdg-open.log")
        ' Five folders up from the test output lies a stubs folder. The test expects the opener
        ' found first on PATH to append each argument as a line to the file named by XDG_OPEN_LOG.
        Dim xStubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"))
        Dim xOldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The program looks for its help file beside the running exe, here the test host.
        Dim xChm As String = Path.Combine(CommonLibClass.GetAppPath(), "MarkupTree.chm")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MarkupTree.chm"), xChm, True)
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", xLog)
        ' A colon joins PATH entries on Unix.
        Environment.SetEnvironmentVariable("PATH", xStubs & ":" & xOldPath)
        Try
            Dim xForm As FormMarkupMain = StartWindow()
            Dim xPath As String = MakeFile("page.html", "<html></html>", SJIS, vbCrLf)
            OpenByMenu(xForm, xPath)
            xForm.mnuOpenBrowser.PerformClick()
            xForm.mnuOpenConfigFolder.PerformClick()
            xForm.mnuHelpIndex.PerformClick()
            ' The openers run as separate processes, so the log is polled for up to 100 × 50 ms
            ' until it has three lines.
            For i As Integer = 1 To 100
                If File.Exists(xLog) AndAlso File.ReadAllLines(xLog).Length = 3 Then Exit For
                Threading.Thread.Sleep(50)
            Next
            ' Both sides are sorted, because the three processes may write in any order. Expected
            ' are the page as a file URL, the settings folder and the help file.
            Assert.Equal({"file://" & xPath, Path.GetDirectoryName(gIniFileName), xChm}.OrderBy(Function(l) l), File.ReadAllLines(xLog).OrderBy(Function(l) l))
            Assert.Empty(Messages)
        Finally
            Environment.SetEnvironmentVariable("PATH", xOldPath)
            File.Delete(xChm)
        End Try
    End Sub

    <Fact>
    Public Sub SourceTypeBoxSwitchesEmptyDocumentKind()
        Dim xForm As FormMarkupMain = StartWindow()
        ' Setting the box's text alone must switch an empty window's document kind and its
        ' write-setting list.
        xForm.ToolStripSourceType.Text = "CSS"
        Assert.IsType(Of AppCssApplicationClass)(xForm.App)
        Assert.Contains("標準", xForm.ToolStripWriteSetting.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        ' The switch leaves only the root node.
        Assert.Equal(1, xForm.TreeView1.GetNodeCount(True))
        xForm.ToolStripSourceType.Text = "Markup"
        Assert.IsType(Of AppMarkupApplicationClass)(xForm.App)
        Assert.Equal("標準", xForm.ToolStripWriteSetting.Text)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ChangeByAnotherProgramIsReportedAndOffersReload()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xPath As String = MakeFile("page.html", "<html><p>old</p></html>", SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        ' The rewrite comes over a second after the open.
        Threading.Thread.Sleep(1100)
        File.WriteAllText(xPath, "<html><p>new</p></html>", SJIS)
        ' The status label is polled for up to 100 × 50 ms, pumping messages, until the change is
        ' reported.
        For i As Integer = 1 To 100
            Application.DoEvents()
            If xForm.StatusLabel1.Text <> "" Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Assert.Equal("編集中のファイルが他のプログラムによって変更されました。", xForm.StatusLabel1.Text)
        mAnswers.Enqueue(DialogResult.Yes)
        ' Called directly. The queued Yes answers its reload question, after which the tree shows
        ' the new text and the status is cleared.
        xForm.CheckOtherProgramEdit()
        Assert.Contains("再読み込みしますか？", Messages.Single())
        Assert.Contains("new", Captions(xForm.TreeView1.Nodes))
        Assert.Equal("", xForm.StatusLabel1.Text)
    End Sub

    <Fact>
    Public Sub DroppedFilesOpenHtmlHereCssInNewWindowAndPassOverPng()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xFiles As String() = {MakeFile("drop.html", "<html><p>1</p></html>", SJIS, vbCrLf), MakeFile("drop.css", "a { color: red; }", SJIS, vbCrLf), MakeFile("drop.png", "x", SJIS, vbCrLf)}
        ' The drop carries three paths; the effect starts at None and all effects are allowed.
        Dim xArgs As New DragEventArgs(New DataObject(DataFormats.FileDrop, xFiles), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        For Each xEvent As String In {"OnDragEnter", "OnDragDrop"}
            ' OnDragEnter and OnDragDrop are protected members of Control, so reflection raises
            ' both with the same arguments. The effect set on enter can then be checked.
            GetType(Control).GetMethod(xEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(xForm, {xArgs})
        Next
        ' The enter step must accept the files as a copy.
        Assert.Equal(DragDropEffects.Copy, xArgs.Effect)
        Assert.Equal(xFiles(0), xForm.App.OpenFilePath)
        Dim xOther As FormMarkupMain = gForms.Values.Cast(Of FormMarkupMain).Single(Function(f) f IsNot xForm)
        ' The HTML file opens in this empty window and the CSS file in a new one. The PNG is
        ' passed over without a message.
        Assert.Equal(xFiles(1), xOther.App.OpenFilePath)
        Assert.Equal("CSS", xOther.ToolStripSourceType.Text)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ExitAllClosesEveryWindowAskingForTheModifiedOne()
        Dim xForm As FormMarkupMain = StartWindow()
        ' The new window stays unchanged. The file then opens in xForm, which is still empty.
        xForm.mnuFileNew.PerformClick()
        Dim xPath As String = MakeFile("page.html", "<html><body><p>x</p></body></html>", SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        RenameTag(xForm, "p", "div")
        ' Opens the library window, which must be gone once every main window has closed.
        xForm.mnuToolLibrary.PerformClick()
        ' キャンセル on the modified window leaves both windows open, the unchanged one too; No lets it end.
        mAnswers.Enqueue(DialogResult.Cancel)
        xForm.mnuAllFileExit.PerformClick()
        Assert.Equal({True, True}, gForms.Values.Cast(Of FormMarkupMain).Select(Function(f) f.Visible))
        For Each xWindow As FormMarkupMain In gForms.Values
            ' Both windows get a new size, so the stored width can show that each close kept its
            ' layout.
            xWindow.Size = New Size(800, 560)
        Next
        mAnswers.Enqueue(DialogResult.No)
        xForm.mnuAllFileExit.PerformClick()
        ' The modified window's prompt is recorded twice, once for each exit attempt.
        Assert.Equal({"page.htmlは更新されています。保存しますか？", "page.htmlは更新されています。保存しますか？"}, Messages)
        Assert.Empty(Application.OpenForms)
        ' Each window kept its layout as 終了 keeps it, and the library window closed as it does.
        Dim xSaved As New MarkupTreeLib.BelvoRo.VB.DataClass
        Call New MarkupTreeLib.BelvoRo.VB.DataSaveLoadClass().LoadXml(xSaved, gIniFileName, "config")
        ' The stored main-window width must be the 800 set before the exit.
        Assert.Equal("800", xSaved.Thread("FormMarkupMain").Thread("FormMarkupMain").DataValue("Width"))
        Assert.Null(gFormLibrary)
    End Sub

    <Fact>
    Public Sub OpeningFromWindowWithFileOpensSecondWindow()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xFirst As String = MakeFile("first.html", "<html><p>1</p></html>", SJIS, vbCrLf)
        Dim xSecond As String = MakeFile("second.html", "<html><p>2</p></html>", SJIS, vbCrLf)
        OpenByMenu(xForm, xFirst)
        ' The first file fills the window. The second open from a window that has a file must show
        ' a new window rather than replace it.
        OpenByMenu(xForm, xSecond)
        Assert.Empty(Messages)
        Dim xNew As FormMarkupMain = gForms.Values.Cast(Of FormMarkupMain).Single(Function(f) f IsNot xForm)
        Assert.True(xNew.Visible)
        Assert.Equal(xSecond, xNew.App.OpenFilePath)
    End Sub

    <Fact>
    Public Sub SavingTwiceKeepsScriptAndStyleText()
        Dim xForm As FormMarkupMain = StartWindow()
        Dim xPath As String = MakeFile("page.html", "<html>" & vbLf & "<style>" & vbLf & "p { color: red; }" & vbLf & "</style>" & vbLf & "<script>" & vbLf & "x = 1;" & vbLf & "</script>" & vbLf & "</html>" & vbLf, SJIS, vbCrLf)
        OpenByMenu(xForm, xPath)
        mAnswers.Enqueue(DialogResult.Yes)
        xForm.mnuFileSave.PerformClick()
        Dim xSaved As String = File.ReadAllText(xPath, SJIS)
        ' Style and script text must be saved as written, with the file's CRLF newlines inside
        ' them.
        Assert.Contains("<style>" & vbCrLf & "p { color: red; }" & vbCrLf & "</style>", xSaved)
        Assert.Contains("<script>" & vbCrLf & "x = 1;" & vbCrLf & "</script>", xSaved)
        ' Yes answers the reload question. The second save raises no first-overwrite question, so
        ' nothing else is queued, and the bytes must match the first save.
        mAnswers.Enqueue(DialogResult.Yes)
        xForm.mnuReload.PerformClick()
        xForm.mnuFileSave.PerformClick()
        Assert.Equal(xSaved, File.ReadAllText(xPath, SJIS))
    End Sub

    <Fact>
    Public Sub CssShortcutsWorkAfterSwitchingFromMarkup()
        Dim xForm As FormMarkupMain = StartWindow()
        xForm.ToolStripSourceType.Text = "CSS"
        ' After the switch to CSS, the only node is the root. It is selected and its panel shown
        ' at once.
        Dim xTop As TreeNode = xForm.TreeView1.Nodes(0)
        xForm.TreeView1.SelectedNode = xTop
        xForm.SaveAndShowNodeAndPanel(xTop)
        ' Ctrl+A in the tree, once the timer has set the tree's menu.
        Wait()
        Press(xForm.TreeView1, Keys.Control Or Keys.A)
        Assert.Empty(Messages)
        ' The test expects Ctrl+A in the tree to leave the root node checked, with no message.
        Assert.True(xTop.Checked)
    End Sub

End Class
